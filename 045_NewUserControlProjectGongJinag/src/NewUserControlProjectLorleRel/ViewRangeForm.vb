' Shows a small floating panel beside the active Revit plan view where the user picks one of three
' stored range sets and edits four integer millimetre values for each set (top, cut, btm, det).
' Init reads the active plan and works out defaults from the height to the next floor level. It
' then loads any stored "top;cut;btm;det" strings from the view and fills a grid of twelve text
' boxes. The form never changes the model itself: it sets fields and m_Event on ViewRangeHandler,
' then raises an ExternalEvent so the handler runs later inside Revit's API context. The shared
' m_ViewPlan records which plan the panel is bound to; MouseEnter calls Init again when the active
' plan changes, and FormClosed clears it.
Imports ComponentFunctionLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Namespace NewUserControlProjectLorleRel
Public Class ViewRangeForm
    Dim m_commandData As ExternalCommandData = Nothing
    Dim doc As Document = Nothing
    ''' <summary>
    ''' Created once, by the first Init call, together with m_ExEvent; calls with reInit True reuse
    ''' both, so the handler keeps its back-reference to this form.
    ''' </summary>
    Dim m_Handler As ViewRangeHandler
    Dim m_ExEvent As ExternalEvent
    ''' <summary>
    ''' Stays 0 until a radio button fires; UpdateTextBox enables only the row whose number matches
    ''' it (1 to 3), and 0 leaves every row disabled.
    ''' </summary>
    Public m_SelectType As Integer = 0
    ''' <summary>
    ''' True while BtSet has the edit rows shown; the next click reads the text boxes back and sets
    ''' it to False again.
    ''' </summary>
    Private bReSet As Boolean = False
    ''' <summary>
    ''' Shared, so it holds one value across all form instances; Init sets it only when it is
    ''' Nothing, MouseEnter replaces or clears it, and FormClosed clears it.
    ''' </summary>
    Private Shared m_ViewPlan As ViewPlan = Nothing

    ''' <summary>
    ''' Returns True only when this call binds the shared m_ViewPlan. It returns False when the
    ''' floor picker is cancelled, when the view is not a plan family, or when a plan is already
    ''' bound; the last case always applies when MouseEnter calls with reInit True, because
    ''' MouseEnter assigns m_ViewPlan first.
    ''' </summary>
    Public Function Init(commandData As ExternalCommandData, Optional reInit As Boolean = False) As Boolean
        m_commandData = commandData
        doc = commandData.Application.ActiveUIDocument.Document

        Dim x As Double = 0
        Dim y As Double = 0
        Dim uiDoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim screenHeight As Double = 0
        Dim screenwidth As Double = 0
        ' GetRectangle fills y, screenHeight, screenwidth and x by reference; the panel is placed
        ' 270 pixels left of x and 180 pixels below y.
        RevitVersionClass.GetRectangle(uiDoc, y, screenHeight, screenwidth, x)
        Location = New System.Drawing.Point(CInt(x - 270.0), CInt(y + 180))

        ' Compact size with the edit rows hidden; BtSet switches between this and 326 by 254.
        Size = New Size(263, 110)

        Dim viewPlan As ViewPlan = TryCast(doc.ActiveView, ViewPlan)
        If viewPlan Is Nothing Then
            ' No plan is active, so a modal floor picker runs. After OK the active view is read
            ' again, and the "Plan" family check in the Else branch is not applied on this path.
            Dim selectFloor As New SelectFloorForm
            selectFloor.init(m_commandData.Application)
            selectFloor.ShowDialog()
            If selectFloor.DialogResult <> DialogResult.OK Then
                Return False
            End If
            viewPlan = TryCast(doc.ActiveView, ViewPlan)
        Else
            Dim viewType As ViewFamilyType = TryCast(doc.GetElement(viewPlan.GetTypeId), ViewFamilyType)
            ' The check passes only when the enum name of the view's family contains "Plan".
            If viewType.ViewFamily.ToString().Contains("Plan") = False Then
                MsgBox("需在平面中使用该功能。", MsgBoxStyle.OkOnly, "提示：")
                Return False
            End If
        End If
        ' Only the first call builds the handler and its ExternalEvent; m_Form lets the handler
        ' reach back to this form.
        If reInit = False Then
            m_Handler = New ViewRangeHandler
            m_ExEvent = ExternalEvent.Create(m_Handler)
            m_Handler.m_Form = Me
        End If

        m_Handler.m_ViewPlan = viewPlan
        Dim uplevel As Level = viewPlan.GenLevel
        Dim NextFloor As Level = RevitFloorClass.GetNextFloorLevel(doc, uplevel)
        Dim cutPlaneOffset As Double
        ' Levels are compared by their Id text. With no next floor, or when the next floor is this
        ' level, the default 9.84251968503937 is used, and times 304.8 it gives 3000.
        If NextFloor Is Nothing OrElse uplevel.Id.ToString = NextFloor.Id.ToString() Then
            cutPlaneOffset = 9.84251968503937
        Else
            ' Level elevations are in Revit's internal feet, so for levels at 0 and 11.811 the
            ' offset is 11.811, and times 304.8 it gives 3600 mm below.
            cutPlaneOffset = NextFloor.Elevation - uplevel.Elevation
        End If

        Dim floorlevels As List(Of Level) = RevitFloorClass.GetFloorLevels(doc)
        ' The third set is offered only on the first level returned by GetFloorLevels; an empty
        ' list disables it.
        If floorlevels.Count <> 0 AndAlso uplevel.Id = floorlevels(0).Id Then
            RadioButton3.Enabled = True
        Else
            RadioButton3.Enabled = False
        End If

        ' Defaults in millimetres. With a 3000 offset they are 3000/2100/0/0 for set 1,
        ' 3001/3000/0/0 for set 2 and 3000/2100/0/-3000 for set 3.
        m_Handler.top1 = CInt(cutPlaneOffset * 304.8)
        m_Handler.cut1 = 2100

        m_Handler.btm1 = 0
        m_Handler.det1 = 0
        m_Handler.top2 = CInt(cutPlaneOffset * 304.8) + 1
        m_Handler.cut2 = CInt(cutPlaneOffset * 304.8)
        m_Handler.btm2 = 0
        m_Handler.det2 = 0
        m_Handler.top3 = CInt(cutPlaneOffset * 304.8)
        m_Handler.cut3 = 2100
        m_Handler.btm3 = 0
        m_Handler.det3 = -3000

        ' When the view carries no property entity, the defaults just set are sent to the handler
        ' through AddP.
        If RevitDBOClass.GetPropertyEntity(viewPlan) Is Nothing Then
            m_Handler.m_Event = EnumViewRangeEvent.AddP
            m_ExEvent.Raise()

        Else
            ' Each stored property holds one set as text; an empty string means that set was never
            ' saved.
            Dim viewRange As String = RevitDBOClass.GetPropertyValue(viewPlan, "门窗范围", doc)
            Dim viewRange2 As String = RevitDBOClass.GetPropertyValue(viewPlan, "梁板范围", doc)
            Dim viewRange3 As String = RevitDBOClass.GetPropertyValue(viewPlan, "基础范围", doc)
            ' A missing preset takes the defaults above, and AddP stores them through the handler,
            ' as MouseEnter also calls Init, outside the host's API context.
            Dim bAddP As Boolean = viewRange = "" OrElse viewRange2 = "" OrElse viewRange3 = ""
            If viewRange = "" Then
                viewRange = m_Handler.top1.ToString & ";" & m_Handler.cut1.ToString() & ";" & m_Handler.btm1.ToString & "; " & m_Handler.det1.ToString()
            End If
            If viewRange2 = "" Then
                viewRange2 = m_Handler.top2.ToString & ";" & m_Handler.cut2.ToString() & ";" & m_Handler.btm2.ToString() & "; " & m_Handler.det2.ToString()
            End If
            If viewRange3 = "" Then
                viewRange3 = m_Handler.top3.ToString & ";" & m_Handler.cut3.ToString() & ";" & m_Handler.btm3.ToString & "; " & m_Handler.det3.ToString
            End If
            ' The stored text is "top;cut;btm;det". Field 0 gives the top. A value with fewer
            ' than four fields, or a non-integer field, makes this throw.
            m_Handler.top1 = CInt(viewRange.Split(";"c)(0))
            m_Handler.cut1 = CInt(viewRange.Split(";"c)(1))
            m_Handler.btm1 = CInt(viewRange.Split(";"c)(2))
            m_Handler.det1 = CInt(viewRange.Split(";"c)(3))

            m_Handler.top2 = CInt(viewRange2.Split(";"c)(0))
            m_Handler.cut2 = CInt(viewRange2.Split(";"c)(1))
            m_Handler.btm2 = CInt(viewRange2.Split(";"c)(2))
            m_Handler.det2 = CInt(viewRange2.Split(";"c)(3))

            m_Handler.top3 = CInt(viewRange3.Split(";"c)(0))
            m_Handler.cut3 = CInt(viewRange3.Split(";"c)(1))
            m_Handler.btm3 = CInt(viewRange3.Split(";"c)(2))
            m_Handler.det3 = CInt(viewRange3.Split(";"c)(3))
            If bAddP Then
                m_Handler.m_Event = EnumViewRangeEvent.AddP
                m_ExEvent.Raise()
            End If

        End If

        ' The top box always shows a value above cut: with top 2000 and cut 2100 it shows 2101.
        ' The handler's top1 itself is left unchanged.
        If m_Handler.top1 > m_Handler.cut1 Then
            TextBox1_1.Text = CStr(m_Handler.top1)
        Else
            TextBox1_1.Text = CStr(m_Handler.cut1 + 1)
        End If
        TextBox1_2.Text = CStr(m_Handler.cut1)
        TextBox1_3.Text = CStr(m_Handler.btm1)
        TextBox1_4.Text = CStr(m_Handler.det1)

        If m_Handler.top2 > m_Handler.cut2 Then
            TextBox2_1.Text = CStr(m_Handler.top2)
        Else
            TextBox2_1.Text = CStr(m_Handler.cut2 + 1)
        End If
        TextBox2_2.Text = CStr(m_Handler.cut2)
        TextBox2_3.Text = CStr(m_Handler.btm2)
        TextBox2_4.Text = CStr(m_Handler.det2)

        If m_Handler.top3 > m_Handler.cut3 Then
            TextBox3_1.Text = CStr(m_Handler.top3)
        Else
            TextBox3_1.Text = CStr(m_Handler.cut3 + 1)
        End If
        TextBox3_2.Text = CStr(m_Handler.cut3)
        TextBox3_3.Text = CStr(m_Handler.btm3)
        TextBox3_4.Text = CStr(m_Handler.det3)

        ' Applies the current m_SelectType so that only the chosen row is editable after a reload.
        UpdateTextBox()
        ' Init leaves edit mode off, so the next BtSet click takes the branch that shows the rows.
        bReSet = False
        BtSet.Text = "重新设置范围"

        ' Binds the shared view only if none is bound yet; see the return rule above.
        If m_ViewPlan Is Nothing Then
            m_ViewPlan = viewPlan
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Disables all twelve boxes first and then enables the one row chosen by m_SelectType.
    ''' </summary>
    Private Sub UpdateTextBox()
        TextBox1_1.Enabled = False
        TextBox1_2.Enabled = False
        TextBox1_3.Enabled = False
        TextBox1_4.Enabled = False
        TextBox2_1.Enabled = False
        TextBox2_2.Enabled = False
        TextBox2_3.Enabled = False
        TextBox2_4.Enabled = False
        TextBox3_1.Enabled = False
        TextBox3_2.Enabled = False
        TextBox3_3.Enabled = False
        TextBox3_4.Enabled = False

        Select Case m_SelectType
            Case 1

                TextBox1_1.Enabled = True
                TextBox1_2.Enabled = True
                TextBox1_3.Enabled = True
                TextBox1_4.Enabled = True
            Case 2

                TextBox2_1.Enabled = True
                TextBox2_2.Enabled = True
                TextBox2_3.Enabled = True
                TextBox2_4.Enabled = True
            Case 3

                TextBox3_1.Enabled = True
                TextBox3_2.Enabled = True
                TextBox3_3.Enabled = True
                TextBox3_4.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Clearing the shared binding lets the next Init on a new form return True. The event is
    ''' raised with whatever m_Event was last assigned, so the handler sees that value.
    ''' </summary>
    Private Sub ViewRangeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        m_ViewPlan = Nothing
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when this button is unchecked, so these assignments run on that
    ''' transition too. Each radio button raises the handler event for its own set.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        m_SelectType = 1
        UpdateTextBox()
        m_Handler.m_Event = EnumViewRangeEvent.Opening
        m_ExEvent.Raise()
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        m_SelectType = 2
        UpdateTextBox()
        m_Handler.m_Event = EnumViewRangeEvent.BeamFloor
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Only reachable when Init enabled RadioButton3, that is, on the first floor level.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        m_SelectType = 3
        UpdateTextBox()
        m_Handler.m_Event = EnumViewRangeEvent.Room
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Toggles edit mode: the first click shows the twelve boxes, and the second hides them, reads
    ''' them into the handler and raises ReSetting.
    ''' </summary>
    Private Sub BtSet_Click(sender As Object, e As EventArgs) Handles BtSet.Click
        If bReSet = False Then
            bReSet = True
            TextBox1_1.Visible = True
            TextBox1_2.Visible = True
            TextBox1_3.Visible = True
            TextBox1_4.Visible = True
            TextBox2_1.Visible = True
            TextBox2_2.Visible = True
            TextBox2_3.Visible = True
            TextBox2_4.Visible = True
            TextBox3_1.Visible = True
            TextBox3_2.Visible = True
            TextBox3_3.Visible = True
            TextBox3_4.Visible = True
            Size = New Size(326, 254)
            BtSet.Text = "确定"
        Else
            bReSet = False
            TextBox1_1.Visible = False
            TextBox1_2.Visible = False
            TextBox1_3.Visible = False
            TextBox1_4.Visible = False
            TextBox2_1.Visible = False
            TextBox2_2.Visible = False
            TextBox2_3.Visible = False
            TextBox2_4.Visible = False
            TextBox3_1.Visible = False
            TextBox3_2.Visible = False
            TextBox3_3.Visible = False
            TextBox3_4.Visible = False
            Size = New Size(263, 110)
            BtSet.Text = "重新设置范围"

            ' CInt accepts text such as "-300". Empty text or a lone "-" throws, and the field and
            ' its box both become 0. Each field is parsed separately, so one bad box does not
            ' reset the others.
            Try
                m_Handler.top1 = CInt(TextBox1_1.Text)
            Catch ex As Exception
                m_Handler.top1 = 0
                TextBox1_1.Text = "0"
            End Try
            Try
                m_Handler.cut1 = CInt(TextBox1_2.Text)
            Catch ex As Exception
                m_Handler.cut1 = 0
                TextBox1_2.Text = "0"
            End Try
            Try
                m_Handler.btm1 = CInt(TextBox1_3.Text)
            Catch ex As Exception
                m_Handler.btm1 = 0
                TextBox1_3.Text = "0"
            End Try
            Try
                m_Handler.det1 = CInt(TextBox1_4.Text)
            Catch ex As Exception
                m_Handler.det1 = 0
                TextBox1_4.Text = "0"
            End Try

            Try
                m_Handler.top2 = CInt(TextBox2_1.Text)
            Catch ex As Exception
                m_Handler.top2 = 0
                TextBox2_1.Text = "0"
            End Try
            Try
                m_Handler.cut2 = CInt(TextBox2_2.Text)
            Catch ex As Exception
                m_Handler.cut2 = 0
                TextBox2_2.Text = "0"
            End Try
            Try
                m_Handler.btm2 = CInt(TextBox2_3.Text)
            Catch ex As Exception
                m_Handler.btm2 = 0
                TextBox2_3.Text = "0"
            End Try
            Try
                m_Handler.det2 = CInt(TextBox2_4.Text)
            Catch ex As Exception
                m_Handler.det2 = 0
                TextBox2_4.Text = "0"
            End Try

            Try
                m_Handler.top3 = CInt(TextBox3_1.Text)
            Catch ex As Exception
                m_Handler.top3 = 0
                TextBox3_1.Text = "0"
            End Try
            Try
                m_Handler.cut3 = CInt(TextBox3_2.Text)
            Catch ex As Exception
                m_Handler.cut3 = 0
                TextBox3_2.Text = "0"
            End Try
            Try
                m_Handler.btm3 = CInt(TextBox3_3.Text)
            Catch ex As Exception
                m_Handler.btm3 = 0
                TextBox3_3.Text = "0"
            End Try
            Try
                m_Handler.det3 = CInt(TextBox3_4.Text)
            Catch ex As Exception
                m_Handler.det3 = 0
                TextBox3_4.Text = "0"
            End Try

            ' Same display rule as in Init: the top box shows cut+1 when the typed top is not
            ' above cut, while the handler keeps the typed value.
            If m_Handler.top1 > m_Handler.cut1 Then
                TextBox1_1.Text = CStr(m_Handler.top1)
            Else
                TextBox1_1.Text = CStr(m_Handler.cut1 + 1)
            End If

            If m_Handler.top2 > m_Handler.cut2 Then
                TextBox2_1.Text = CStr(m_Handler.top2)
            Else
                TextBox2_1.Text = CStr(m_Handler.cut2 + 1)
            End If


            If m_Handler.top3 > m_Handler.cut3 Then
                TextBox3_1.Text = CStr(m_Handler.top3)
            Else
                TextBox3_1.Text = CStr(m_Handler.cut3 + 1)
            End If

            ' Raised only after all twelve handler fields are assigned, so the handler reads a
            ' complete set.
            m_Handler.m_Event = EnumViewRangeEvent.ReSetting
            m_ExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the panel bound to the active plan. A non-plan view unbinds both the form and the
    ''' handler, and a different plan triggers a reload.
    ''' </summary>
    Private Sub ViewRangeForm_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Dim viewPlan As ViewPlan = TryCast(doc.ActiveView, ViewPlan)
        If viewPlan Is Nothing Then
            m_ViewPlan = Nothing
            m_Handler.m_ViewPlan = Nothing
        Else
            Dim viewType As ViewFamilyType = TryCast(doc.GetElement(viewPlan.GetTypeId), ViewFamilyType)
            If viewType.ViewFamily.ToString().Contains("Plan") = False Then
                m_ViewPlan = Nothing
                m_Handler.m_ViewPlan = Nothing
            Else
                If m_ViewPlan Is Nothing Then
                    m_ViewPlan = viewPlan
                    ' reInit True keeps the existing handler and event. Init returns False here
                    ' because m_ViewPlan was just assigned, and that result is ignored.
                    Init(m_commandData, True)
                Else
                    If m_ViewPlan.Id <> viewPlan.Id Then
                        m_ViewPlan = viewPlan
                        Init(m_commandData, True)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typed input is limited to numeric characters, backspace and "-". Where the minus sign goes
    ''' is not checked, so "12-3" can be typed, and BtSet later turns it into 0.
    ''' </summary>
    Private Sub TextBox1_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1_1.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1_2.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1_3.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1_4.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2_1.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2_2.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2_3.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2_4.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3_1.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3_2.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3_3.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Each of the twelve boxes has its own copy of this filter, so any change to the allowed keys
    ''' has to be made in all twelve handlers.
    ''' </summary>
    Private Sub TextBox3_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3_4.KeyPress
        If Char.IsNumber(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub
End Class
End Namespace
