' Keeps the inspection form's data and the Revit model in step. It writes the inspection rows as
' JSON to a text file beside the project, after putting back each listed element's stored graphic
' overrides in the active view. Clicking a category label highlights that label, shows the
' matching help text, and fills the grid from memory or from a fresh load. Apply passes the form
' to the shared handler, and UpdataElem makes all edits in one transaction chosen by Kind. Each
' row finds its element from the digits in Elem's string form. Size edits duplicate or reuse a
' type named after the row, set its parameters, then move the instance onto that type.
Imports FuncIxreVik
Imports System.IO
Imports Newtonsoft.Json
Imports Autodesk.Revit.DB

Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace
    Implements IModelChangeUpdata


    ''' <summary>
    ''' Returns early when there are no rows or the active view's level gives no floor level. Rows
    ''' whose element no longer exists are skipped by Continue For, so they are left out of the JSON
    ''' as well. Rows whose Elem text lacks "id" are still written out.
    ''' </summary>
    Public Sub SaveDataOnSql()
        If rowList Is Nothing OrElse rowList.Count = 0 Then Return
        Dim fLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If fLevel Is Nothing Then
            Return
        End If

        Dim datas As List(Of InspectRowClass) = New List(Of InspectRowClass)

        For i = 0 To rowList.Count - 1

            Dim row As InspectRowClass = rowList(i)
            ' The element id is every digit left after stripping all other characters, e.g. "id
            ' 12345" gives "12345" and then ElementId 12345.
            If row.Elem.ToString.Contains("id") Then
                Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                Dim elem As Element = m_doc.GetElement(New ElementId(CInt(id)))

                If elem Is Nothing OrElse Not elem.IsValidObject Then Continue For

                Dim errOverrideGrap As OverrideGraphicSettings = Nothing
                ' OverrideGraphicDic is keyed by the integer element id. A failure from
                ' SetElementOverrides is swallowed, so one element cannot stop the save.
                If OverrideGraphicDic.TryGetValue(elem.Id.IntegerValue, errOverrideGrap) Then
                    Try
                        m_doc.ActiveView.SetElementOverrides(elem.Id, errOverrideGrap)
                    Catch ex As Exception
                    End Try
                End If
            End If
            datas.Add(row)
        Next

        Dim json As String = JsonConvert.SerializeObject(datas)
        '写到文本中
        If String.IsNullOrEmpty(FuncIxreVik.PubModule.doc.PathName) Then Return
        File.WriteAllText(Path.GetDirectoryName(FuncIxreVik.PubModule.doc.PathName) & "/核查列表.txt", json)
    End Sub

    ''' <summary>
    ''' Returns the last structural foundation symbol whose Name equals typeName. If none matches,
    ''' it duplicates the first symbol under that name, which changes the document, so it needs an
    ''' open transaction. With no foundation symbols loaded, First throws.
    ''' </summary>
    Private Function GetFamilyType(ByVal typeName As String) As FamilySymbol
        Dim collector As FilteredElementCollector = New FilteredElementCollector(PubModule.m_doc)
        Dim elems As ICollection(Of Element) = collector.OfCategory(BuiltInCategory.OST_StructuralFoundation).OfClass(GetType(FamilySymbol)).ToElements()
        Dim fs As FamilySymbol = Nothing

        For Each sym As FamilySymbol In elems
            If sym.Name = typeName Then fs = sym
        Next
        If fs Is Nothing Then fs = CType(CType(elems.First(), FamilySymbol).Duplicate(typeName), FamilySymbol)

        Return fs
    End Function

    ''' <summary>
    ''' Picks the help text for Label1 from the clicked category label's text. Text that matches no
    ''' branch leaves Label1 unchanged.
    ''' </summary>
    Private Sub SetLableText(ByVal lb As Label)
        If lb.Text = "独立基础" Then
            Label1.Text = "提示：1、单击名称输入新的构件名称；单击尺寸输入新的尺寸，如：400x400或400*400；单击厚度输入新的厚度；" & vbCrLf & vbCrLf & "      2、双击定位构件；" & vbCrLf & vbCrLf & "      3、Ctrl/Shift+鼠标左键可以多选进行批量修改。"
        ElseIf lb.Text = "桩基" Then
            Label1.Text = "提示：1、单击名称输入新的构件名称；单击尺寸输入新的尺寸；单击桩基长度输入新的长度；" & vbCrLf & vbCrLf & "      2、双击定位构件；" & vbCrLf & vbCrLf & "      3、Ctrl/Shift+鼠标左键可以多选进行批量修改。"
        ElseIf lb.Text = "基础梁" OrElse lb.Text = "梁" Then
            Label1.Text = "提示：1、单击名称输入新的构件名称；单击尺寸输入新的尺寸，如：400x400或400*400；" & vbCrLf & vbCrLf & "      2、双击定位构件；" & vbCrLf & vbCrLf & "      3、Ctrl/Shift+鼠标左键可以多选进行批量修改。"
        ElseIf lb.Text = "柱" Then
            Label1.Text = "提示：1、单击名称输入新的构件名称；单击尺寸输入新的尺寸，如：400x400或400*400；" & vbCrLf & vbCrLf & "      2、双击定位构件；" & vbCrLf & vbCrLf & "      3、Ctrl/Shift+鼠标左键可以多选进行批量修改。"
        ElseIf lb.Text = "建筑墙" OrElse lb.Text = "结构墙" Then
            Label1.Text = "提示：1、单击名称输入新的构件名称；单击墙厚输入新的墙厚；下拉修改墙类型；" & vbCrLf & vbCrLf & "      2、双击定位构件；" & vbCrLf & vbCrLf & "      3、Ctrl/Shift+鼠标左键可以多选进行批量修改。"
        ElseIf lb.Text = "门窗" Then
            Label1.Text = "提示：1、单击名称输入新的名称；单击尺寸输入新的尺寸，如：400x400或400*400；单击门底/窗台高度输入新的高度；" & vbCrLf & vbCrLf & "      2、双击定位构件；" & vbCrLf & vbCrLf & "      3、Ctrl/Shift+鼠标左键可以多选进行批量修改。"
        ElseIf lb.Text = "房间" Then
            Label1.Text = "提示：1、单击房间名可修改（应用生效，重合房间不可修改），双击可定位，Ctrl/Shift+鼠标左键可多选后批量修改；" & vbCrLf & vbCrLf & "      2、核对房间布置情况时可以使用【合并房间名】/【绘制分隔线】进行调整；（合并房间名只作用于重合房间）" & vbCrLf & vbCrLf & "      3、可以依据墙体和分隔线确认房间闭合区域，若存在墙体偏移，则可调整当前标高的计算高度再布置。"
        ElseIf lb.Text = "道面" Then
            Label1.Text = "提示：1、双击定位构件；"
        ElseIf lb.Text = "分隔缝" Then
            Label1.Text = "提示：1、双击定位构件；"
        End If
    End Sub

    ''' <summary>
    ''' Groups the elements' ids into one new group and renames the group's type to starName.
    ''' Creating the group changes the document, so a transaction must already be started.
    ''' </summary>
    Private Function CreatGroup(ByVal Elements As List(Of Element), ByVal starName As String) As Group
        Dim eleids As New List(Of ElementId)
        Dim newGroup As Group = Nothing

        For Each ele In Elements
            eleids.Add(ele.Id)
        Next
        newGroup = m_doc.Create.NewGroup(eleids)

        newGroup.GroupType.Name = starName
        '给组取个名儿。

        Return newGroup
    End Function

    ''' <summary>
    ''' Shared click handler for category labels Label2 to Label10. It records the grid size first,
    ''' because the size is put back after the data is reloaded.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click, Label9.Click, Label8.Click, Label7.Click, Label6.Click, Label5.Click, Label4.Click, Label3.Click, Label10.Click
        InsWidth = gvInspect.Size.Width
        InsHeigh = gvInspect.Size.Height

        ' Detaching the data source first keeps the old rows from being shown while columns and
        ' data for the new category are set up.
        gvInspect.DataSource = Nothing

        '设置控件的样式
        For Each c In Controls
            Dim obj = DirectCast(c, Object)
            If TypeOf (obj) Is GroupBox Then
                Dim gb = DirectCast(obj, GroupBox)
                If CStr(gb.Tag) = "main" Then
                    For Each c1 In gb.Controls
                        Dim obj1 = DirectCast(c1, Object)
                        If TypeOf (obj1) Is Label Then
                            Dim lb1 = DirectCast(obj1, Label)
                            lb1.BackColor = System.Drawing.Color.White
                        End If
                    Next
                End If
            End If
        Next
        ' InspectType decides whether the batch button or Label12 is shown; any other value leaves
        ' both as they were.
        If InspectType = "土建" Then
            btnBatch.Visible = True
            Label12.Visible = False
        ElseIf InspectType = "机场" Then
            btnBatch.Visible = False
            Label12.Visible = True
        End If

        '选择的控件变化样式
        Dim lb = DirectCast(sender, Label)

        SetLableText(lb)
        AddCheckControl(lb.Text)

        errDic = GetErrDic(lb.Text)

        lb.BackColor = System.Drawing.Color.LightSkyBlue

        Dim datas As New List(Of InspectRowClass)

        ' For wall categories, the grid's combo editor lists the two usages that UpdataElem maps
        ' to WALL_STRUCTURAL_SIGNIFICANT.
        If lb.Text = "建筑墙" OrElse lb.Text = "结构墙" Then
            RepositoryItemComboBox1.Items.Clear()
            RepositoryItemComboBox1.Items.Add("建筑墙")
            RepositoryItemComboBox1.Items.Add("结构墙")
        End If
        ' Reuses the in-memory rowList only when the clicked category is already Kind and Types is
        ' set. Otherwise rows are reloaded into newRowList, and SetErr runs on them before they
        ' are copied into datas.
        If Kind = lb.Text AndAlso Types Then

            GetData(datas, rowList)
            gvInspect.DataSource = datas
            GridView1.RefreshData()
            datas.Sort()

            SetUI(lb.Text)

            SetErr(datas, lb.Text)
            gvInspect.Size = New Size(InsWidth, InsHeigh)
        Else
            ' Kind changes to the clicked category only when Types is false.
            If Not Types Then Kind = lb.Text

            SetUI(lb.Text)

            GetDataBySql(lb.Text, newRowList)
            SetErr(newRowList, lb.Text)
            GetData(datas, newRowList)
            gvInspect.DataSource = datas
            gvInspect.Size = New Size(InsWidth, InsHeigh)
            GridView1.RefreshData()
            datas.Sort()
        End If

    End Sub

    '应用修改。
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' No edits happen here: the form becomes the shared handler's target and event code 1 is
        ' raised.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)

    End Sub

    ''' <summary>
    ''' All rows are applied in one transaction. Any exception rolls back every edit and shows the
    ''' error message.
    ''' </summary>
    Private Sub UpdataElem()
        '应用修改。
        Dim t As Transaction = New Transaction(PubModule.m_doc, "updata")
        ' If anything throws, Catch rolls back and shows the message. After a rollback the status
        ' is no longer Started, so the Commit in Finally runs only on success.
        Try
            t.Start()

            ' Kind picks the edit branch. "道面" and "分隔缝" make no edits and only take part in the
            ' recolouring pass below.
            Select Case Kind
                Case "柱", "独立基础", "桩基"
                    For i = 0 To Me.GridView1.RowCount - 1
                        Dim row As InspectRowClass = Me.GridView1.GetRow(i)

                        If row.Elem.ToString.Contains("id") Then
                            Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                            Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(id)))

                            If elem Is Nothing Then Continue For

                            Dim fi As FamilyInstance = elem
                            Dim fs As FamilySymbol = PubModule.m_doc.GetElement(fi.GetTypeId)

                            Dim sgb As CadLib.GraphicsBlock = Nothing
                            ' The type is duplicated or reused before the shape check, so a type
                            ' named row.Name can exist even for rows that are skipped at the next
                            ' check.
                            Dim newType As ElementType = ElementTypeDuplicate(PubModule.m_doc, fs, row.Name)

                            ' GetGraphy fills sgb with the symbol's outline. Rows whose outline is
                            ' not a UnionBlock are skipped entirely, including the type change.
                            Graphics2DLib.Graphics2D.GetGraphy(PubModule.m_doc, PubModule.m_app, fs, sgb)

                            If TypeOf (sgb) IsNot CadLib.UnionBlock Then Continue For

                            Dim ub As CadLib.UnionBlock = sgb


                            If GraphicsMathLib.SameGraphyClass.GetJMType(ub) = "圆形" Then
                                '直径/半径
                                Dim sizeText As String = row.Size
                                ' Size text is converted to Double and divided by 304.8 to turn
                                ' millimetres into feet, e.g. "600" gives about 1.9685. Columns
                                ' take this value as "b" and foundations as "半径".
                                Dim d As Double = sizeText / 304.8

                                If Kind = "柱" Then

                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "b").Set(d)
                                Else
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "半径").Set(d)
                                End If

                            ElseIf GraphicsMathLib.SameGraphyClass.GetJMType(ub) = "矩形" Then

                                If Kind = "柱" Then
                                    ' Width and Height are set without the 304.8 division that
                                    ' Size and Ply get.
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "b").Set(row.Width)
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "h").Set(row.Height)
                                Else

                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "宽度").Set(row.Width)
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "长度").Set(row.Height)
                                End If

                            Else
                                '实在定位不出，只好手工选择了。
                            End If

                            ' Foundation thickness is written only when the type has "厚度". Piles
                            ' prefer the instance's "桩長度"-style "桩长度" parameter and fall back to
                            ' the type's "厚度".
                            If Kind = "独立基础" Then
                                If RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "厚度") IsNot Nothing Then
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "厚度").Set(row.Ply / 304.8)
                                End If
                                '修改厚度。
                            ElseIf Kind = "桩基" Then
                                If RevitLibIxreVik.RevitVersionClass.GetElemParameter(elem, "桩长度") IsNot Nothing Then
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(elem, "桩长度").Set(row.Ply / 304.8)
                                Else
                                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "厚度").Set(row.Ply / 304.8)
                                End If

                                '要修改PileLength
                            Else

                            End If

                            ' The instance switches type last, so it picks up the already edited
                            ' parameters.
                            fi.ChangeTypeId(newType.Id)

                        Else
                        End If

                    Next
                    '修改可锁定对象的尺寸。

                Case "建筑墙", "结构墙"
                    For i = 0 To Me.GridView1.RowCount - 1
                        Dim row As InspectRowClass = Me.GridView1.GetRow(i)

                        If row.Elem.ToString.Contains("id") Then
                            Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                            Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(id)))

                            If elem Is Nothing Then Continue For

                            ' The duplicated wall type's layers are replaced by a single Structure
                            ' layer that is Ply millimetres thick. StructuralMaterialIndex 0
                            ' points at that only layer.
                            Dim fi As Wall = elem
                            Dim usage As String = row.Type
                            Dim fs As WallType = PubModule.m_doc.GetElement(fi.GetTypeId)
                            Dim newType As WallType = ElementTypeDuplicate(PubModule.m_doc, fs, row.Name)
                            Dim cs As CompoundStructure = newType.GetCompoundStructure()

                            Dim layers As New List(Of CompoundStructureLayer)
                            Dim funtionLayer As New CompoundStructureLayer
                            funtionLayer.Width = row.Ply / 304.8
                            funtionLayer.Function = MaterialFunctionAssignment.Structure

                            layers.Add(funtionLayer)

                            cs.SetLayers(layers)
                            cs.StructuralMaterialIndex = 0

                            newType.SetCompoundStructure(cs)

                            '让墙类型符合预设，外文件与系统族一定要同步，并且外文件的类型与属性(层数与厚度)要与系统一致才行！！！
                            If usage = "建筑墙" Then
                                ' The usage column sets the wall instance's structural flag: 0 for
                                ' "建筑墙", 1 for "结构墙". Any other value leaves the flag unchanged.
                                elem.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(0)

                            ElseIf usage = "结构墙" Then
                                elem.Parameter(BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(1)
                            End If

                            fi.ChangeTypeId(newType.Id)

                        Else
                        End If

                    Next
                Case "门窗"

                    For i = 0 To Me.GridView1.RowCount - 1
                        Dim row As InspectRowClass = Me.GridView1.GetRow(i)

                        If row.Elem.ToString.Contains("id") Then
                            Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                            Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(id)))

                            If elem Is Nothing Then Continue For

                            Dim fi As FamilyInstance = elem
                            Dim fs As FamilySymbol = PubModule.m_doc.GetElement(fi.GetTypeId)
                            ' Door and window width and height are set on the duplicated type. The
                            ' sill or base height goes on the instance through SetValueString, so
                            ' Ply is read as display-unit text.
                            Dim newType As ElementType = ElementTypeDuplicate(PubModule.m_doc, fs, row.Name)

                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "宽度").Set(row.Width)
                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "高度").Set(row.Height)
                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(elem, "底高度").SetValueString(row.Ply)

                            fi.ChangeTypeId(newType.Id)

                        End If

                    Next
                    '修改可锁定对象的尺寸。

                Case "基础梁", "梁"

                    For i = 0 To Me.GridView1.RowCount - 1
                        Dim row As InspectRowClass = Me.GridView1.GetRow(i)

                        If row.Elem.ToString.Contains("id") Then
                            Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                            Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(id)))

                            If elem Is Nothing Then Continue For

                            Dim fi As FamilyInstance = elem
                            Dim fs As FamilySymbol = PubModule.m_doc.GetElement(fi.GetTypeId)
                            ' Beam types are named from Name and Size, e.g. "KL1(300x600)", so
                            ' beams with the same name but different sizes get separate types.
                            Dim newType As FamilySymbol = ElementTypeDuplicate(PubModule.m_doc, fs, row.Name & "(" & row.Size & ")")
                            Dim temp As String


                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "b").Set(row.Width)
                            RevitLibIxreVik.RevitVersionClass.GetElemParameter(newType, "h").Set(row.Height)


                            fi.ChangeTypeId(newType.Id)

                            ' Only a lowercase 'x' splits Size, so "300*600" gives one part and
                            ' the flag stays. For "300x600", an Issue of "梁高为10,尺寸" becomes ",尺寸"
                            ' and then "尺寸" after the comma trims.
                            If row.Issue.Contains("梁高为10") Then
                                Dim temps As String() = row.Size.Split("x"c)
                                If temps.Length = 2 Then
                                    temp = temps(1)
                                    If temp = "10" Then
                                    Else
                                        row.Issue = row.Issue.Replace("梁高为10", "")
                                        row.Issue = row.Issue.TrimStart(","c)
                                        row.Issue = row.Issue.TrimEnd(","c)
                                    End If
                                End If

                                ' An Issue left empty becomes "无", which the recolouring pass
                                ' below skips.
                                If String.IsNullOrEmpty(row.Issue) Then row.Issue = "无"
                            End If

                        End If

                    Next
                Case "房间"
                    '只改名字，无需改类型。
                    For i = 0 To Me.GridView1.RowCount - 1
                        Dim row As InspectRowClass = Me.GridView1.GetRow(i)

                        If row.Elem.ToString.Contains("id") Then
                            Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                            Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(id)))

                            If elem Is Nothing Then Continue For

                            ' Rooms only get the new name; their type is not touched.
                            elem.Name = row.Name

                            '只改名字就好了。
                        End If
                    Next

                Case "道面"
                Case "分隔缝"

            End Select

            ' Second pass over all rows, inside the same transaction. Issues with "尺寸" or "图形"
            ' colour the element purple, otherwise "无名称构件" colours it blue, so purple wins when
            ' both are present.
            For i = 0 To Me.GridView1.RowCount - 1
                Dim row As InspectRowClass = Me.GridView1.GetRow(i)

                If row.Issue = "无" OrElse Not row.Elem.ToString.Contains("id") Then Continue For

                Dim id As String = System.Text.RegularExpressions.Regex.Replace(row.Elem.ToString(), "[^0-9]+", "")
                Dim elem As Element = PubModule.m_doc.GetElement(New ElementId(CInt(id)))

                If elem Is Nothing Then Continue For

                If row.Issue.Contains("尺寸") OrElse row.Issue.Contains("图形") Then
                    RevitCPUClass.SetElemColorNoneTransaction(elem, New Autodesk.Revit.DB.Color(System.Drawing.Color.Purple.R, System.Drawing.Color.Purple.G, System.Drawing.Color.Purple.B))
                ElseIf row.Issue.Contains("无名称构件") Then
                    RevitCPUClass.SetElemColorNoneTransaction(elem, New Autodesk.Revit.DB.Color(System.Drawing.Color.Blue.R, System.Drawing.Color.Blue.G, System.Drawing.Color.Blue.B))
                End If

            Next

        Catch ex As Exception
            If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            If t.GetStatus() = TransactionStatus.Started Then t.Commit()
        End Try

        ' Runs after the transaction ends. Calling the checkbox handler with Nothing and then
        ' refreshing shows the Issue text edited during the apply.
        chbNonName_CheckedChanged(Nothing, Nothing)
        Me.GridView1.RefreshData()

    End Sub

    ''' <summary>
    ''' Returns an existing type of the same runtime class, category, name and family name, so
    ''' applying again reuses it. With no such match, for example the same name in another family,
    ''' the source type is duplicated under newName.
    ''' </summary>
    Public Function ElementTypeDuplicate(ByVal m_activeDoc As Document, ByVal type As ElementType, ByVal newName As String) As ElementType
        Dim coll As IList(Of Element) = New FilteredElementCollector(m_activeDoc).OfClass(type.GetType).OfCategoryId(type.Category.Id).ToElements()

        For Each ele In coll
            If newName = ele.Name Then
                Dim elemet As ElementType = ele
                If type.FamilyName = elemet.FamilyName Then Return ele
            End If
        Next
        Dim newT As ElementType = type.Duplicate(newName)
        Return newT
    End Function

End Class
