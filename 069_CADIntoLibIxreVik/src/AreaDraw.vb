' Draws filled regions under a type name the user picks or types. On load, the name box is filled
' with the distinct type names of filled regions in the active view. Clicking draw checks the
' name, stores the form on the shared Revit handler and raises its event. ChangeModel records the
' form in LaneUpdate.dataClass1 and asks Revit to place a filled region type. FillNameChange then
' gives a region the type named in the box, and closing the form clears that LaneUpdate reference.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik

Public Class AreaDraw : Implements BaseFormInterFace, IModelChangeUpdata
    ''' <summary>
    ''' Characters refused in a type name; the draw button and the name box both check against this
    ''' list.
    ''' </summary>
    Dim StrList As New List(Of String) From {
                        "\",
                        ":",
                        "{",
                        "}",
                        "[",
                        "]",
                        "|",
                        ";",
                        "<",
                        ">",
                        "?",
                        "`",
                    "~"
                    }
    Public uidoc As UIDocument = Nothing
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            ClassName = "绘制区域"
        End Get
    End Property

    Public NameList As New List(Of String)
    Private Sub btnDrawing_Click(sender As Object, e As EventArgs) Handles btnDrawing.Click
        ' An empty name is refused first. For a forbidden character, only the first match in list
        ' order is removed and the click ends, so the corrected name needs a second click; for
        ' example "a:b" becomes "ab" with a warning.
        If ComboBoxEdit1.Text = "" Then
            TaskDialog.Show("提示", "名称不能为空值或包含:" & vbLf & "\ : { } [ ] | ; < > ? ` ~")
        Else
            For Each Str As String In StrList
                If ComboBoxEdit1.Text.Contains(Str) Then
                    ComboBoxEdit1.Text = ComboBoxEdit1.Text.Replace(Str, "")
                    TaskDialog.Show("提示", "名称不能为空值或包含:" & vbLf & "\ : { } [ ] | ; < > ? ` ~")
                    Exit Sub
                End If
            Next
            FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
            FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
        End If
    End Sub
    ''' <summary>
    ''' Only the element from the first id is retyped. Nothing changes when the list is empty, when
    ''' the element lookup or its conversion throws, when the document has no filled region type, or
    ''' when no fill pattern name contains the solid-fill text.
    ''' </summary>
    Public Sub FillNameChange(addList As List(Of ElementId))

        If addList.Count = 0 Then
            Exit Sub
        End If
        Dim fill As FilledRegion = Nothing
        Try
            fill = PubModule.m_doc.GetElement(addList(0))
        Catch ex As Exception
            Exit Sub
        End Try
        Dim ListFillRegionType = (From x In New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(FilledRegionType)) Select CType(x, FilledRegionType)).ToList
        Dim PatternId = (From x In New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(FillPatternElement)) Where x.Name.Contains("实体填充")).FirstOrDefault
        If ListFillRegionType.Count = 0 Then
            Exit Sub
        End If
        If PatternId Is Nothing Then
            Exit Sub
        End If
        ' A missing type is made by duplicating the first existing filled region type under the
        ' box text, so its other settings come from that type.
        Dim regionType As FilledRegionType = (From x In ListFillRegionType Where x.Name.Equals(ComboBoxEdit1.Text)).FirstOrDefault
        If regionType Is Nothing Then
            regionType = ListFillRegionType(0).Duplicate(ComboBoxEdit1.Text)
            ListFillRegionType.Add(regionType)
        End If
        ' The pattern parameter is tried under two names in turn; if neither exists, the pattern
        ' is left unchanged.
        Dim PatternParm = regionType.LookupParameter("填充样式")
        If PatternParm Is Nothing Then
            PatternParm = regionType.LookupParameter("前景填充样式")
        End If
        If PatternParm IsNot Nothing Then
            PatternParm.Set(PatternId.Id)
        End If
        Dim ParmList = regionType.GetParameters("背景")
        If ParmList.Count > 0 Then
            ParmList(0).Set(1)
        End If

        ' The colour goes to the first 颜色 parameter, or else to the first foreground pattern
        ' colour parameter; the same fixed integer is written in either case.
        If regionType.GetParameters("颜色").Count > 0 Then
            regionType.GetParameters("颜色")(0).Set(12632256)
        Else
            If regionType.GetParameters("前景图案颜色").Count > 0 Then

                regionType.GetParameters("前景图案颜色")(0).Set(12632256)
            End If
        End If
        fill.ChangeTypeId(regionType.Id)

    End Sub

    Private Sub AreaDraw_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        LaneUpdate.dataClass1 = Nothing
    End Sub

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
    End Sub

    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
    End Function

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub

    Private Sub AreaDraw_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ComboBoxEdit1.Text = "1"
        m_Handler.EventRaise(EnumButtonType.ZDYCloss)
    End Sub

    Private Sub AreaDraw_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_Handler.m_FormType = FormType.ZDY
        m_Handler.m_Form = Me
        ' The inverted type filter makes the collector return element instances in the active view
        ' rather than types; each filled region's type name is added only once.
        Dim collector As New FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id)
        collector.WherePasses(New ElementIsElementTypeFilter(True))
        Dim ListElementType = collector.ToElements
        Dim ListFillRegionType As New List(Of FilledRegion)
        For Each ele In ListElementType
            Dim EE = TryCast(ele, FilledRegion)
            If EE Is Nothing Then
                Continue For
            End If
            Dim fillRegion As FilledRegion = EE
            Dim name = PubModule.m_doc.GetElement(fillRegion.GetTypeId).Name

            If NameList.Contains(name) Then
                Continue For
            End If
            NameList.Add(name)
            ComboBoxEdit1.Properties.Items.Add(name)
        Next
    End Sub
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' The form is stored before placement is requested; AreaDraw_Closing clears it again.
        LaneUpdate.dataClass1 = Me
        Dim ListFillRegionType = (From x In New FilteredElementCollector(PubModule.m_doc).OfClass(GetType(FilledRegionType)) Select CType(x, FilledRegionType)).ToList
        Dim FilledType As FilledRegionType = (From x In ListFillRegionType).FirstOrDefault
        PubModule.commandData.Application.ActiveUIDocument.PostRequestForElementTypePlacement(FilledType)
    End Sub

    ''' <summary>
    ''' A typed name is kept for later selection only if it is non-empty, has no forbidden character
    ''' and is not already listed; otherwise it is dropped without a warning.
    ''' </summary>
    Private Sub ComboBoxEdit1_LostFocus(sender As Object, e As EventArgs) Handles ComboBoxEdit1.LostFocus
        If ComboBoxEdit1.Text = "" Then
            Exit Sub
        End If
        For Each Str As String In StrList
            If ComboBoxEdit1.Text.Contains(Str) Then
                Exit Sub
            End If
        Next
        If NameList.Contains(ComboBoxEdit1.Text) Then
            Exit Sub
        End If
        NameList.Add(ComboBoxEdit1.Text)
        ComboBoxEdit1.Properties.Items.Add(ComboBoxEdit1.Text)
    End Sub
End Class
