' A form for choosing a wall type for vertical faces and a floor or roof type for flat or sloped
' faces, then passing that choice to a PickFaceEx handler through a Revit external event. On load
' it points the handler's refreshData delegate at RefreshData, so the handler can pull the current
' names as an XmBz. When a typed name matches no existing type, RefreshData creates a new type and
' renames it. GetWall fills the two combo lists, filtered by the thickness and keyword boxes when
' their check boxes are on. ArrangeByFace stores the resolved ids in zsData and raises the event,
' and closing the form disposes the event.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports DevExpress.XtraEditors
Imports ElevationLib
Imports FuncIxreVik

Public Class DecorateXM
    Inherits System.Windows.Forms.Form
    Public m_Handler As PickFaceEx
    Public m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Must be set before the form loads, because Load calls SetComboxItem, which queries this
    ''' document.
    ''' </summary>
    Public doc As Document
    ''' <summary>
    ''' Persists between clicks, so an id that ArrangeByFace cannot resolve keeps its earlier value.
    ''' </summary>
    Public zsData As New XmBz
    ''' <summary>
    ''' Maps each combo-facing key to a class id. CreateDecorateType uses the id to choose between
    ''' Decorate and BaseDraw creation, so a key missing here makes that lookup throw
    ''' KeyNotFoundException.
    ''' </summary>
    Dim dicDecorateType As New Dictionary(Of String, Integer) From {
        {"外墙面", Decorate.wqmClassid},
        {"外墙脚手架", Decorate.jsjClassid},
        {"内墙面", Decorate.nqmClassid},
        {"踢脚线", Decorate.tjxClassid},
        {"墙裙", Decorate.qqClassid},
        {"独立柱面", Decorate.dlzmClassid},
        {"外墙防水", Decorate.wqfsClassid},
        {"砼墙保温", Decorate.tqbwClassid},
        {"砖墙保温", Decorate.zqbwClassid},
        {"柱保温", Decorate.zbwClassid},
        {"梁侧装饰", Decorate.lczsClassid},
        {"梁保温", Decorate.lbwClassid},
        {"侧壁防水", BaseDraw.cbfsClassid},
        {"楼地面", Decorate.ldmClassid},
        {"天棚", Decorate.tpClassid},
        {"上口防水", BaseDraw.skfsClassid},
        {"底板防水", BaseDraw.dbfsClassid},
        {"屋面装饰", Decorate.wmClassid}
    }

    ''' <summary>
    ''' Holds the same wall-type names that SetComboxItem puts into ComboBoxEdit1, and is cleared
    ''' with it.
    ''' </summary>
    Private _ComboBoxEditValueList As New List(Of String)
    ''' <summary>
    ''' Text captured on Enter by whichever text box got focus last. Leave handlers compare against
    ''' it and restore it.
    ''' </summary>
    Private _txtValue As String = ""

    ''' <summary>
    ''' PmId holds the floor or roof type chosen in ComboBoxEdit2. LmId holds the wall type chosen
    ''' in ComboBoxEdit1.
    ''' </summary>
    Public Class XmBz
        Public PmId As ElementId = Nothing
        Public LmId As ElementId = Nothing

    End Class

    Private Sub DecorateXM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PubModule.m_Handler.SetingClick(Me, SplitContainer2)

        Dim form As DecorateXM = New DecorateXM
        m_Handler = New PickFaceEx
        m_ExEvent = ExternalEvent.Create(m_Handler)
        ' The handler calls back into RefreshData to read the combo text at the moment it runs.
        m_Handler.refreshData = AddressOf RefreshData

        ' A thickness of -1 and an empty key turn off both filters, so every wall and floor type
        ' is listed.
        SetComboxItem(-1, "")
    End Sub

    ''' <summary>
    ''' Clears and refills both combos from GetWall. Wall types go to ComboBoxEdit1 and floor types
    ''' to ComboBoxEdit2, and the typed text in each is reset.
    ''' </summary>
    Public Sub SetComboxItem(h As Double, key As String)
        Dim lms As List(Of Element) = GetWall(doc, GetType(WallType), h, key)
        ComboBoxEdit1.Text = ""
        ComboBoxEdit1.Properties.Items.Clear()
        _ComboBoxEditValueList.Clear()
        For i As Integer = 0 To lms.Count - 1
            ComboBoxEdit1.Properties.Items.Add(lms(i).Name)
            _ComboBoxEditValueList.Add(lms(i).Name)
        Next

        Dim pms As List(Of Element) = GetWall(doc, GetType(FloorType), h, key)
        ComboBoxEdit2.Text = ""
        ComboBoxEdit2.Properties.Items.Clear()
        For i As Integer = 0 To pms.Count - 1
            ComboBoxEdit2.Properties.Items.Add(pms(i).Name)
        Next
    End Sub

    ''' <summary>
    ''' Builds a fresh XmBz from the combo text, replaces zsData with it, and returns it. Ids stay
    ''' Nothing for empty names.
    ''' </summary>
    Private Function RefreshData() As XmBz
        Dim jlName As String = ComboBoxEdit2.Text.ToString()
        Dim llName As String = ComboBoxEdit1.Text.ToString()

        Dim filterPart = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        Dim filterFloor As New ElementClassFilter(GetType(FloorType))
        Dim filterRoof As New ElementClassFilter(GetType(RoofType))
        Dim filter = New LogicalOrFilter(filterFloor, filterRoof)
        Dim filterElement = New FilteredElementCollector(doc).WherePasses(filter)

        Dim xmbz As New XmBz

        ' ComboBoxEdit2 is listed from FloorType only, but a name is matched here against roof
        ' types too.
        Dim ptype = filterElement.FirstOrDefault(Function(t) t.Name = jlName)
        If ptype IsNot Nothing Then
            xmbz.PmId = ptype.Id
        Else
            ' A non-empty name with no match creates a new type under the "天棚" key. The wall
            ' branch below uses "内墙面". The new name is added to the combo list only when creation
            ' returned an id.
            If Not jlName = "" Then
                'xinjian'
                xmbz.PmId = CreateDecorateType("天棚", jlName)
                If xmbz.PmId IsNot Nothing Then
                    ComboBoxEdit2.Properties.Items.Add(jlName)
                End If
            End If
        End If

        Dim ltype = filterPart.FirstOrDefault(Function(t) t.Name = llName)
        If ltype IsNot Nothing Then
            xmbz.LmId = ltype.Id
        Else
            If Not llName = "" Then
                'xinjian'
                xmbz.LmId = CreateDecorateType("内墙面", llName)
                If xmbz.LmId IsNot Nothing Then
                    ComboBoxEdit1.Properties.Items.Add(llName)
                End If
            End If
        End If

        ' Rescans both collectors and overwrites the ids with the last element whose name equals
        ' the typed text.
        For i As Integer = 0 To filterElement.Count - 1
            Dim pjName As String = filterElement(i).Name
            If jlName = pjName Then
                Dim pId As ElementId = filterElement(i).Id
                xmbz.PmId = pId
            End If
        Next

        For i As Integer = 0 To filterPart.Count - 1
            Dim ljName As String = filterPart(i).Name
            If llName = ljName Then
                Dim lId As ElementId = filterPart(i).Id
                xmbz.LmId = lId
            End If
        Next

        zsData = xmbz
        Return zsData
    End Function

    ''' <summary>
    ''' Creates a type through the family that owns the mapped class id, then renames it in its own
    ''' transaction. It needs a valid Revit API context with no transaction already open.
    ''' </summary>
    Private Function CreateDecorateType(decorateType As String, typeName As String) As ElementId
        Dim Zsjc() As Integer = {Decorate.wqmClassid, Decorate.jsjClassid, Decorate.nqmClassid,
                                    Decorate.tjxClassid, Decorate.qqClassid, Decorate.dlzmClassid,
                                    Decorate.wqfsClassid, Decorate.tqbwClassid, Decorate.zqbwClassid,
                                    Decorate.zbwClassid, Decorate.lczsClassid, Decorate.lbwClassid,
                                    Decorate.ldmClassid, Decorate.tpClassid, Decorate.wmClassid}
        Dim Zsfs() As Integer = {BaseDraw.cbfsClassid, BaseDraw.skfsClassid, BaseDraw.dbfsClassid}

        Dim typeId As ElementId = Nothing
        Dim decorateKey As Integer = dicDecorateType(decorateType)

        ' A key found in neither array leaves typeId as Nothing, so nothing is renamed and Nothing
        ' is returned.
        If Zsjc.Contains(decorateKey) Then
            typeId = Decorate.AddZsType(doc, decorateKey)
        ElseIf Zsfs.Contains(decorateKey) Then
            typeId = BaseDraw.AddBaseFsType(doc, decorateKey)
        End If

        If typeId IsNot Nothing Then
            Using trans As New Transaction(doc)
                trans.Start("change type name")
                Dim ty = doc.GetElement(typeId)
                ty.Name = typeName
                trans.Commit()
            End Using
        End If

        Return typeId
    End Function

    ''' <summary>
    ''' Requires at least one name. If only one is given, the user confirms that the other face kind
    ''' will produce no elements.
    ''' </summary>
    Private Sub ArrangeByFace_Click(sender As Object, e As EventArgs) Handles ArrangeByFace.Click
        Dim jlName As String = ComboBoxEdit2.Text.ToString()
        Dim llName As String = ComboBoxEdit1.Text.ToString()

        If String.IsNullOrEmpty(jlName) AndAlso String.IsNullOrEmpty(llName) Then
            MessageBox.Show("请选择装饰类型", "提示")
            Exit Sub
        Else
            If String.IsNullOrEmpty(jlName) Then
                If MessageBox.Show("选择平面或斜面将无法生成构件，是否继续？", "提示", MessageBoxButtons.YesNo) = DialogResult.No Then
                    Exit Sub
                End If
            ElseIf String.IsNullOrEmpty(llName) Then
                If MessageBox.Show("选择立面将无法生成构件，是否继续？", "提示", MessageBoxButtons.YesNo) = DialogResult.No Then
                    Exit Sub
                End If
            End If
        End If

        Dim filterPart = New FilteredElementCollector(doc).OfClass(GetType(WallType))
        Dim filterFloor As New ElementClassFilter(GetType(FloorType))
        Dim filterRoof As New ElementClassFilter(GetType(RoofType))
        Dim filter = New LogicalOrFilter(filterFloor, filterRoof)
        Dim filterElement = New FilteredElementCollector(doc).WherePasses(filter)

        ' Only existing types are resolved here; no type is created.
        Dim ptype = filterElement.FirstOrDefault(Function(t) t.Name = jlName)
        If ptype IsNot Nothing Then
            zsData.PmId = ptype.Id
        Else
        End If

        Dim ltype = filterPart.FirstOrDefault(Function(t) t.Name = llName)
        If ltype IsNot Nothing Then
            zsData.LmId = ltype.Id
        End If

        ' The handler receives zsData and acts on it when Revit processes the raised event.
        m_Handler.zsdata = zsData
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Returns the elements of eletype that pass the thickness limit phy and the keyword list key.
    ''' A phy of zero or less disables the thickness test, and an empty key disables the keyword
    ''' test. With both disabled, every element is returned.
    ''' </summary>
    Public Function GetWall(ByVal doc As Document, eletype As Type, phy As Double, key As String) As List(Of Element)
        Dim els = New FilteredElementCollector(doc).OfClass(eletype).ToList()
        Dim result As New List(Of Element)
        For i As Integer = 0 To els.Count - 1
            Dim el As Element = els(i)
            Dim elHy As Double = 0
            If TypeOf el Is WallType Then
                ' Wall width is in feet; multiplying by 304.8 gives millimetres. For example, 0.5
                ' ft becomes 152.4 mm, which passes a phy of 200.
                elHy = CType(el, WallType).Width * 304.8
            Else
                elHy = MemoryProperDataClass.GetBoardPlyByType(doc, el)
            End If
            Dim pKey As String = els(i).Name
            Dim bh As Boolean = False
            If elHy <= phy Then
                bh = True
            End If
            Dim bk As Boolean = False

            ' Full-width commas count as commas and empty parts are dropped, so "A，B,,C" gives A,
            ' B, C. A key made only of commas yields no parts, so bk stays False and nothing is
            ' added.
            Dim regKey = key.Replace("，", ",").Split(",").Where(Function(s) s <> "").ToList()
            For Each k In regKey
                If pKey.Contains(k) Then
                    bk = True
                    Exit For
                End If
            Next
            ' When both filters are active, an element must pass both: its thickness is within phy
            ' and its name contains one of the keywords.
            If phy > 0 AndAlso Not key = "" Then
                If bh AndAlso bk Then
                    result.Add(el)
                End If
            ElseIf phy > 0 Then
                If bh Then
                    result.Add(el)
                End If
            Else
                If Not key = "" Then
                    If bk Then
                        result.Add(el)
                    End If
                Else
                    result.Add(el)
                End If
            End If
        Next
        Return result
    End Function

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        CheckChangeCom()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        CheckChangeCom()
    End Sub

    Public Sub CheckChangeCom()
        Dim phy As String = TextBox1.Text.ToString()
        ' Stays -1, turning the thickness filter off, when the check box is unchecked or the text
        ' is not numeric.
        Dim PHydouble As Double = -1
        If CheckBox1.Checked AndAlso IsNumeric(phy) Then
            PHydouble = CDbl(phy)
        End If

        Dim key As String = ""
        If CheckBox2.Checked Then
            key = TextBox2.Text.ToString()
        End If

        SetComboxItem(PHydouble, key)
    End Sub

    ''' <summary>
    ''' Text that is not a positive number is replaced by the value saved on Enter. A valid change
    ''' refreshes the lists only while CheckBox1 is checked.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If Not IsNumeric(TextBox1.Text.ToString()) Then
            MsgBox("输入不合规，请输入数字", MsgBoxStyle.OkOnly, "提示")
            TextBox1.Text = _txtValue
        Else
            If CDbl(TextBox1.Text.ToString()) <= 0 Then
                MsgBox("输入不合规，请输入大于0的数字", MsgBoxStyle.OkOnly, "提示")
                TextBox1.Text = _txtValue
            Else
                If Not TextBox1.Text.ToString() = _txtValue Then
                    If CheckBox1.Checked Then
                        CheckChangeCom()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TextBox2_Leave(sender As Object, e As EventArgs) Handles TextBox2.Leave
        If Not TextBox2.Text.ToString() = _txtValue Then
            If CheckBox2.Checked Then
                CheckChangeCom()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the text before editing so that the Leave handler can detect a change or undo an
    ''' invalid entry.
    ''' </summary>
    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        _txtValue = TextBox1.Text.ToString()
    End Sub

    Private Sub TextBox2_Enter(sender As Object, e As EventArgs) Handles TextBox2.Enter
        _txtValue = TextBox2.Text.ToString()
    End Sub

    Private Sub ComboBoxEdit1_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.TextChanged
        ' Closes the drop-down once the edit value becomes empty.
        If String.IsNullOrEmpty(ComboBoxEdit1.EditValue) Then
            ComboBoxEdit1.ClosePopup()
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        PubModule.m_Handler.SetingClick(Me, SplitContainer2)
    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
        PubModule.m_Handler.SetingClick(Me, SplitContainer2)
    End Sub

    Private Sub DecorateXM_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        PubModule.m_Handler.RestoreData()
    End Sub

    Private Sub DecorateXM_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the external event created in Load. Setting it to Nothing stops it from being
        ' disposed a second time.
        If m_ExEvent IsNot Nothing Then
            m_ExEvent.Dispose()
            m_ExEvent = Nothing
        End If
    End Sub
End Class
