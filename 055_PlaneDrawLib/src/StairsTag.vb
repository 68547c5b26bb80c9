' Drives a Revit form that toggles groups of stair annotations in the active section or elevation
' view. On load it builds one ExternalEvent around a shared LogoEventHandlerStairsTag, hands it
' the UI document and this form, and calls loading(). loading() scans the view for grids, stairs
' and tagged annotation or model elements, and sets each checkbox from what it finds. Every
' checkbox, the SimpleButton1 button and the form's closing put a numeric code in the handler's
' excute field, plus IsOrNot and a length where needed, then Raise the event so the work runs in
' Revit's API context. Switching views reruns loading() or closes the form.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class StairsTag
    ''' <summary>
    ''' Stairs grouped by CreateStairsFrm.GroupingAllStairs, refilled by each loading().
    ''' </summary>
    Public sc As List(Of CreateStairsFrm.Staircases)
    Public doc As Autodesk.Revit.DB.Document = Nothing
    Public uiDoc As Autodesk.Revit.UI.UIDocument = Nothing
    Public DimensionTypeGrid As Autodesk.Revit.DB.DimensionType = Nothing
    Public listGrids As New List(Of Autodesk.Revit.DB.Grid)
    Public m_Handler As LogoEventHandlerStairsTag
    Public m_ExEvent As Autodesk.Revit.UI.ExternalEvent
    ''' <summary>
    ''' Element ids already tagged in the view, keyed by the same code the matching checkbox sends
    ''' through excute (0–6). Key 3 comes from generic models, the rest from generic annotations.
    ''' </summary>
    Public EleDic As New Dictionary(Of Integer, List(Of Autodesk.Revit.DB.ElementId))
    ''' <summary>
    ''' Integer id of the view loading() last scanned; -1 only until the first loading().
    ''' </summary>
    Public ViewId As Integer = -1

    '切换视图事件
    Public Sub ViewActived(sender As Object, e As Autodesk.Revit.UI.Events.ViewActivatedEventArgs)
        ' Refreshing uidoc before the check keeps the handler pointed at the current UI document.
        ' WheatherViewChange does the reload or close itself, so its result is not needed here.
        m_Handler.uidoc = uiDoc
        If WheatherViewChange() Then

        End If
    End Sub
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.Close()
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Code 7 is the only request sent from a button; the checkboxes use 0–6 and closing uses
        ' 8.
        m_Handler.excute = 7
        m_ExEvent.Raise()
    End Sub

    Private Sub ceTLDW_CheckedChanged(sender As Object, e As EventArgs) Handles ceTLDW.CheckedChanged
        m_Handler.IsOrNot = ceTLDW.Checked
        ' The text box holds millimetres, and dividing by 304.8 converts to feet, Revit's internal
        ' length unit: the default 450 becomes about 1.476 ft. The value is written before Raise
        ' so it is in place when the queued handler runs.
        m_Handler.StairsBeamTagMoveLen = CType(TextEdit1.Text, Double) / 304.8
        m_Handler.excute = 0
        m_ExEvent.Raise()
    End Sub

    Private Sub ceTDSP_CheckedChanged(sender As Object, e As EventArgs) Handles ceTDSP.CheckedChanged
        m_Handler.IsOrNot = ceTDSP.Checked
        ' Same conversion with TextEdit2; its default 500 mm gives about 1.640 ft.
        m_Handler.HorizontalTagMoveLen = CType(TextEdit2.Text, Double) / 304.8
        m_Handler.excute = 1
        m_ExEvent.Raise()
    End Sub

    Private Sub ceTDCZ_CheckedChanged(sender As Object, e As EventArgs) Handles ceTDCZ.CheckedChanged
        m_Handler.IsOrNot = ceTDCZ.Checked
        ' Same conversion with TextEdit3; its default 700 mm gives about 2.297 ft.
        m_Handler.VerticalTagMoveLen = CType(TextEdit3.Text, Double) / 304.8
        m_Handler.excute = 2
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Codes 3 to 6 carry no offset length, only the checked state and the code.
    ''' </summary>
    Private Sub ceGCD_CheckedChanged(sender As Object, e As EventArgs) Handles ceGCD.CheckedChanged
        m_Handler.IsOrNot = ceGCD.Checked
        m_Handler.excute = 3
        m_ExEvent.Raise()
    End Sub

    Private Sub ceTBH_CheckedChanged(sender As Object, e As EventArgs) Handles ceTBH.CheckedChanged
        m_Handler.IsOrNot = ceTBH.Checked
        m_Handler.excute = 4
        m_ExEvent.Raise()
    End Sub

    Private Sub ceJCPT_CheckedChanged(sender As Object, e As EventArgs) Handles ceJCPT.CheckedChanged
        m_Handler.IsOrNot = ceJCPT.Checked
        m_Handler.excute = 5
        m_ExEvent.Raise()
    End Sub

    Private Sub ceZW_CheckedChanged(sender As Object, e As EventArgs) Handles ceZW.CheckedChanged
        m_Handler.IsOrNot = ceZW.Checked
        m_Handler.excute = 6
        m_ExEvent.Raise()
    End Sub

    Private Sub TextEdit1_LostFocus(sender As Object, e As EventArgs) Handles TextEdit1.LostFocus
        ' Accepts only a positive whole number. Empty, non-numeric, zero or negative text is
        ' rejected, and any '-', '+' or '.' is refused too, so '12.5' or '+8' fall back to the
        ' default 450. AndAlso short-circuits, so CType only runs on text IsNumeric accepts.
        If String.IsNullOrEmpty(TextEdit1.Text) OrElse (IsNumeric(TextEdit1.Text) AndAlso CType(TextEdit1.Text, Double) <= 0) OrElse (Not IsNumeric(TextEdit1.Text)) OrElse TextEdit1.Text.Contains("-") OrElse TextEdit1.Text.Contains("+") OrElse TextEdit1.Text.Contains(".") Then
            MsgBox("请输入大于0的整数!", MsgBoxStyle.Information, "提示")
            TextEdit1.Text = "450"
        End If
    End Sub

    Private Sub TextEdit2_LostFocus(sender As Object, e As EventArgs) Handles TextEdit2.LostFocus
        ' Same rule as TextEdit1, with 500 as the fallback.
        If String.IsNullOrEmpty(TextEdit2.Text) OrElse (IsNumeric(TextEdit2.Text) AndAlso CType(TextEdit2.Text, Double) <= 0) OrElse (Not IsNumeric(TextEdit2.Text)) OrElse TextEdit2.Text.Contains("-") OrElse TextEdit2.Text.Contains("+") OrElse TextEdit2.Text.Contains(".") Then
            MsgBox("请输入大于0的整数!", MsgBoxStyle.Information, "提示")
            TextEdit2.Text = "500"
        End If
    End Sub

    Private Sub TextEdit3_LostFocus(sender As Object, e As EventArgs) Handles TextEdit3.LostFocus
        ' Same rule as TextEdit1, with 700 as the fallback.
        If String.IsNullOrEmpty(TextEdit3.Text) OrElse (IsNumeric(TextEdit3.Text) AndAlso CType(TextEdit3.Text, Double) <= 0) OrElse (Not IsNumeric(TextEdit3.Text)) OrElse TextEdit3.Text.Contains("-") OrElse TextEdit3.Text.Contains("+") OrElse TextEdit3.Text.Contains(".") Then
            MsgBox("请输入大于0的整数!", MsgBoxStyle.Information, "提示")
            TextEdit3.Text = "700"
        End If
    End Sub

    Private Sub StairsTag_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The handler is created first because ExternalEvent.Create needs it. It receives
        ' dataClass = Me, so it holds a reference to this form.
        m_Handler = New LogoEventHandlerStairsTag
        m_Handler.uidoc = uiDoc
        m_Handler.dataClass = Me
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)
        '查找轴网标注
        DimensionTypeGrid = CreateStairsFrm.DimensionTypeSet(doc)
        ' Subscribed before the first loading(), so a close inside loading() also unsubscribes it.
        ' The first reload still comes from the user actually switching views.
        AddHandler uiDoc.Application.ViewActivated, AddressOf ViewActived
        loading()
    End Sub

    Public Sub loading()
        ' ViewId is stored first, so WheatherViewChange treats this view as current even if
        ' loading() closes the form below.
        ViewId = doc.ActiveView.Id.IntegerValue
        ' Cleared because the Add calls below throw on a key that already exists, which a second
        ' scan after a view switch would otherwise hit.
        EleDic.Clear()
        ' Only grids visible in the active view are kept; the cast plus the IsNot Nothing test
        ' drops anything that is not a Grid.
        listGrids = (From Element1 In New Autodesk.Revit.DB.FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Grids).OfClass(GetType(Autodesk.Revit.DB.Grid)) Let filter = CType(Element1, Autodesk.Revit.DB.Grid) Where filter IsNot Nothing Select filter).ToList
        '查找楼梯
        Dim stc As List(Of Autodesk.Revit.DB.Element) = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "楼梯", doc.ActiveView)
        ' With no stairs there is nothing to tag, so the form closes and Return skips the grouping
        ' and all checkbox updates.
        If stc.Count = 0 Then
            MsgBox("此视图未找到楼梯!", MsgBoxStyle.Information, "提示")
            Me.Close()
            Return
        End If
        '汇总分组
        sc = CreateStairsFrm.GroupingAllStairs(doc, stc)

        ' Generic annotations in the view are the candidates for codes 0, 1, 2, 4, 5 and 6. Each
        ' query below keeps those whose 所属功能 value equals one label. The GetPropertyEntity guard
        ' comes first under AndAlso, so GetPropertyValue only runs on elements that have an
        ' entity.
        Dim sca As List(Of Autodesk.Revit.DB.Element) = New Autodesk.Revit.DB.FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_GenericAnnotation).ToElements().ToList()
        If sca IsNot Nothing AndAlso sca.Count > 0 Then
            Dim ScaTLDW As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In sca Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "梯梁定位尺寸标注" Select element.Id).ToList
            If ScaTLDW IsNot Nothing AndAlso ScaTLDW.Count > 0 Then
                ' A checkbox is ticked only when at least one matching element exists, and the ids
                ' go under the same key as that checkbox's excute code.
                EleDic.Add(0, ScaTLDW)
                ceTLDW.Checked = True
            Else
                ceTLDW.Checked = False
            End If

            Dim ScaTDSP As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In sca Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "梯段水平尺寸标注" Select element.Id).ToList
            If ScaTDSP IsNot Nothing AndAlso ScaTDSP.Count > 0 Then
                EleDic.Add(1, ScaTDSP)
                ceTDSP.Checked = True
            Else
                ceTDSP.Checked = False
            End If

            Dim ScaTDCZ As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In sca Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "梯段垂直尺寸标注" Select element.Id).ToList
            If ScaTDCZ IsNot Nothing AndAlso ScaTDCZ.Count > 0 Then
                EleDic.Add(2, ScaTDCZ)
                ceTDCZ.Checked = True
            Else
                ceTDCZ.Checked = False
            End If

            Dim ScaTBH As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In sca Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "梯段厚度尺寸标注" Select element.Id).ToList
            If ScaTBH IsNot Nothing AndAlso ScaTBH.Count > 0 Then
                ' Key 4, not 3: code 3 belongs to the elevation-point checkbox, which is filled
                ' from generic models further down.
                EleDic.Add(4, ScaTBH)
                ceTBH.Checked = True
            Else
                ceTBH.Checked = False
            End If

            Dim ScaTGCPT As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In sca Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "楼梯平台标注" Select element.Id).ToList
            If ScaTGCPT IsNot Nothing AndAlso ScaTGCPT.Count > 0 Then
                EleDic.Add(5, ScaTGCPT)
                ceJCPT.Checked = True
            Else
                ceJCPT.Checked = False
            End If

            Dim ScaTZW As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In sca Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "楼梯剖图轴网尺寸标注" Select element.Id).ToList
            If ScaTZW IsNot Nothing AndAlso ScaTZW.Count > 0 Then
                EleDic.Add(6, ScaTZW)
                ceZW.Checked = True
            Else
                ceZW.Checked = False
            End If
        Else
            ' No generic annotations in the view means none of these six groups exist.
            ceTLDW.Checked = False
            ceTDSP.Checked = False
            ceTDCZ.Checked = False
            ceTBH.Checked = False
            ceJCPT.Checked = False
            ceZW.Checked = False
        End If

        ' Elevation points are generic model elements rather than annotations, so they need their
        ' own collector. It runs whether or not annotations were found.
        Dim scg As List(Of Autodesk.Revit.DB.Element) = New Autodesk.Revit.DB.FilteredElementCollector(doc, doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_GenericModel).ToElements().ToList()
        If scg IsNot Nothing AndAlso scg.Count > 0 Then
            Dim ScaTGCD As List(Of Autodesk.Revit.DB.ElementId) = (From element As Autodesk.Revit.DB.Element In scg Where RevitLibIxreVik.RevitDBOClass.GetPropertyEntity(element) IsNot Nothing AndAlso RevitLibIxreVik.RevitDBOClass.GetPropertyValue(element, "所属功能", doc) = "梯板高程点" Select element.Id).ToList
            If ScaTGCD IsNot Nothing AndAlso ScaTGCD.Count > 0 Then
                EleDic.Add(3, ScaTGCD)
                ceGCD.Checked = True
            Else
                ceGCD.Checked = False
            End If
        Else
            ceGCD.Checked = False
        End If

    End Sub

    Function WheatherViewChange() As Boolean
        ' Returns False only when the active view is the one loading() last scanned.
        If Not doc.ActiveView.Id.IntegerValue = ViewId Then
            ' ViewSection covers section and elevation views, the only kinds this form works in.
            ' Any other view closes the form, and True is still returned because the view did
            ' change.
            If TypeOf uiDoc.ActiveView Is Autodesk.Revit.DB.ViewSection Then
                ' loading() may itself close the form if the new view has no stairs.
                loading()
                Return True
            Else
                MsgBox("请切换到立面视图或者剖面视图！", MsgBoxStyle.Information, "提示")
                Me.Close()
                Return True
            End If

        Else
            Return False
        End If
    End Function

#Region "其他"
    Private Sub GroupBox1_Click(sender As Object, e As EventArgs) Handles GroupBox1.Click
        ' Clicking empty group box space takes focus off a text box, so that box's LostFocus
        ' validation runs.
        GroupBox1.Focus()
    End Sub

    Private Sub GroupBox2_Click(sender As Object, e As EventArgs) Handles GroupBox2.Click
        GroupBox2.Focus()
    End Sub

    Private Sub GroupBox3_Click(sender As Object, e As EventArgs) Handles GroupBox3.Click
        GroupBox3.Focus()
    End Sub
    Private Sub TextEdit1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit1.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus to the close button, which fires this box's LostFocus check
            ' without closing the form.
            SimpleButton2.Focus()
        End If
    End Sub

    Private Sub TextEdit3_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit3.KeyDown
        If e.KeyCode = Keys.Enter Then
            SimpleButton2.Focus()
        End If
    End Sub

    Private Sub TextEdit2_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEdit2.KeyDown
        If e.KeyCode = Keys.Enter Then
            SimpleButton2.Focus()
        End If
    End Sub
#End Region

    Private Sub StairsTag_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        ' Unsubscribing stops later view switches from calling loading() on a closed form. Code 8
        ' is then sent to the handler as the form's last request.
        RemoveHandler uiDoc.Application.ViewActivated, AddressOf ViewActived
        m_Handler.excute = 8
        m_ExEvent.Raise()
    End Sub
End Class
