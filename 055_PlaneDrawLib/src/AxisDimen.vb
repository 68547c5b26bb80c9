' A Revit dialog that collects axis-dimension options and hands them to an external event handler,
' which does the work inside Revit's API context. Load creates the handler and its ExternalEvent
' once. Each of the two buttons first runs TipCheck, then copies the checkbox states, target view
' ids and the two distances onto the handler, then raises the event. The doc field must be set
' before either button is clicked. LostFocus checks keep both distance boxes holding positive
' integers, so the later CInt calls receive digit strings.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms

Public Class AxisDimen
    Public doc As Document
    ''' <summary>
    ''' Reused for every request, so each click overwrites the settings left by the previous one.
    ''' </summary>
    Public m_Handler As AxisDimentagventHandler1
    Public m_ExEvent As ExternalEvent
    Public Property uiDoc As UIDocument
    ''' <summary>
    ''' Both the handler and the event are built once here, and both button handlers depend on them.
    ''' </summary>
    Private Sub AxisDimen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_Handler = New AxisDimentagventHandler1
        m_ExEvent = ExternalEvent.Create(m_Handler)
    End Sub

    Private Sub CurrentView_Click(sender As Object, e As EventArgs) Handles CurrentView.Click
        If TipCheck() = False Then
            Return
        End If
        Dim nearTagText As String = NearTag.Text
        Dim arciDisText As String = ArciDis.Text
        ' Only plan and section views are accepted; any other active view type leaves both casts
        ' Nothing.
        Dim vp As Autodesk.Revit.DB.ViewPlan = TryCast(doc.ActiveView, Autodesk.Revit.DB.ViewPlan)
        Dim vs As Autodesk.Revit.DB.ViewSection = TryCast(doc.ActiveView, Autodesk.Revit.DB.ViewSection)
        If vp Is Nothing And vs Is Nothing Then
            Dim Tip As String = "当前视图无法生成标注，请先切换到平面视图"
            Dim tile As String = "提示"
            Dim res = MsgBox(Tip, MsgBoxStyle.OkCancel, tile)
            If res = vbOK Then
                ' In this branch no event is raised, so the user must click again once a suitable
                ' view is active.
                Dim axisSelect As New ViewSelect
                axisSelect.uiDoc = uiDoc
                axisSelect.ShowDialog()
            ElseIf res = vbCancel Then
                Return
            End If
        Else
            m_Handler.doc = doc
            ' firstTag, SecondTag, NearTag and StartTag are assigned through the class name, so
            ' they are shared by every handler instance. The other options are set per instance.
            AxisDimentagventHandler1.firstTag = firstTag.Checked
            AxisDimentagventHandler1.SecondTag = secondTag.Checked
            m_Handler.ThirdTag = thirdTag.Checked
            m_Handler.up_direc = up_direc.Checked
            m_Handler.down_direc = down_direc.Checked
            m_Handler.right_direc = right_direc.Checked
            m_Handler.left_direc = left_direc.Checked
            ' ArciDis feeds StartTag. The conversion assumes the LostFocus checks have already
            ' forced both boxes to digits.
            AxisDimentagventHandler1.NearTag = CInt(nearTagText)
            AxisDimentagventHandler1.StartTag = CInt(arciDisText)
            Dim axisList As New List(Of ElementId)
            ' Only the active view is targeted here, while SelectView_Click can target many views.
            axisList.Add(doc.ActiveView.Id)
            m_Handler.listView = axisList
            ' Raise only queues the request, and the handler runs later when Revit processes
            ' external events.
            m_ExEvent.Raise()
        End If

    End Sub
    ''' <summary>
    ''' Returns False after a prompt unless at least one of the three tag boxes and one of the four
    ''' direction boxes is checked.
    ''' </summary>
    Private Function TipCheck() As Boolean
        Dim nearTagText As String = NearTag.Text
        Dim arciDisText As String = ArciDis.Text
        If firstTag.Checked = False Then
            If secondTag.Checked = False Then
                If thirdTag.Checked = False Then
                    Dim Tip As String = "请选择需要的标注！"
                    Dim tile As String = "提示"
                    MsgBox(Tip, MsgBoxStyle.Information, tile)
                    Return False
                End If
            End If
        End If
        If up_direc.Checked = False Then
            If down_direc.Checked = False Then
                If right_direc.Checked = False Then
                    If left_direc.Checked = False Then
                        Dim Tip As String = "请选择标注方向"
                        Dim tile As String = "提示"
                        MsgBox(Tip, MsgBoxStyle.Information, tile)
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function
    Private Sub SelectView_Click(sender As Object, e As EventArgs) Handles SelectView.Click
        If TipCheck() = False Then
            Return
        End If
        Dim selectV As New SelectView
        If selectV.ShowDialog = DialogResult.OK Then
            Dim listText As List(Of DevExpress.XtraTreeList.Nodes.TreeListNode) = selectV.treeListView.GetAllCheckedNodes
            Dim nearTagText As String = NearTag.Text
            Dim arciDisText As String = ArciDis.Text
            Dim axisList As New List(Of ElementId)
            For Each m As DevExpress.XtraTreeList.Nodes.TreeListNode In listText
                ' Nodes at levels 0 and 1 are skipped, so only checked nodes at level 2 or deeper
                ' add their Tag as a view id.
                If m.Level = 1 Then
                    Continue For
                ElseIf m.Level = 0 Then
                    Continue For
                Else
                    axisList.Add(m.Tag)
                End If
            Next
            m_Handler.doc = doc
            AxisDimentagventHandler1.firstTag = firstTag.Checked
            AxisDimentagventHandler1.SecondTag = secondTag.Checked
            m_Handler.ThirdTag = thirdTag.Checked
            m_Handler.up_direc = up_direc.Checked
            m_Handler.down_direc = down_direc.Checked
            m_Handler.right_direc = right_direc.Checked
            m_Handler.left_direc = left_direc.Checked
            m_Handler.listView = axisList
            AxisDimentagventHandler1.NearTag = CInt(nearTagText)
            AxisDimentagventHandler1.StartTag = CInt(arciDisText)
            ' Raised even when no deeper node was checked, in which case listView is empty.
            m_ExEvent.Raise()
        End If
    End Sub

    Private Sub NearTag_KeyDown(sender As Object, e As KeyEventArgs) Handles NearTag.KeyDown
        ' Moving focus to the button fires LostFocus on the box, so Enter triggers the validation
        ' below.
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            CurrentView.Focus()
        End If
    End Sub

    Private Sub ArciDis_KeyDown(sender As Object, e As KeyEventArgs) Handles ArciDis.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            CurrentView.Focus()
        End If
    End Sub
    ''' <summary>
    ''' 控制框只能输出数字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub NearTag_LostFocus(sender As Object, e As EventArgs) Handles NearTag.LostFocus
        ' The pattern matches digit-only text with at least one non-zero digit. For example,
        ' "0100" passes and CInt gives 100, while "", "000", "-5" and "1.5" fail and the box is
        ' reset to 1000.
        Dim rule As New System.Text.RegularExpressions.Regex("^[0-9]*[1-9][0-9]*$")
        If rule.IsMatch(NearTag.Text) = False Then
            Dim Tip As String = "请输入大于0的整数"
            Dim tile As String = "提示"
            MsgBox(Tip, MsgBoxStyle.Information, tile)
            NearTag.Text = "1000"
        Else
            If rule.IsMatch(NearTag.Text) = False Then
                Dim Tip As String = "请输入大于0的整数"
                Dim tile As String = "提示"
                MsgBox(Tip, MsgBoxStyle.Information, tile)
                NearTag.Text = "1000"
            Else

            End If
        End If
    End Sub

    Private Sub ArciDis_LostFocus(sender As Object, e As EventArgs) Handles ArciDis.LostFocus
        ' Same rule and same 1000 reset as NearTag, applied to the distance that becomes StartTag.
        Dim rule As New System.Text.RegularExpressions.Regex("^[0-9]*[1-9][0-9]*$")
        If rule.IsMatch(ArciDis.Text) = False Then
            Dim Tip As String = "请输入大于0的整数"
            Dim tile As String = "提示"
            MsgBox(Tip, MsgBoxStyle.Information, tile)
            ArciDis.Text = "1000"
        Else
            If rule.IsMatch(ArciDis.Text) = False Then
                Dim Tip As String = "请输入大于0的整数"
                Dim tile As String = "提示"
                MsgBox(Tip, MsgBoxStyle.Information, tile)
                ArciDis.Text = "1000"
            Else

            End If
        End If
    End Sub
End Class
