' Fills one inspection row per Revit element and sets up the inspection grid for the element kind
' being checked. GetRowData finds the element by the id in an InspectClass and strips a
' parenthesised size from its name. It then branches on the form's Kind to fill Size, Ply or Type,
' reading type or instance parameters converted from feet to millimetres, or falling back to
' section geometry from Graphics2D. SetUI shows, hides, reorders and recaptions grid columns for
' the same kind strings, and GetErrDic maps issue codes to the messages for that kind. All three
' switch on the same Chinese kind names, so a new kind needs a case in each.
Imports CadLib.CADCommon
Imports CADIntoLibIxreVik.ShareData
Imports CadLib.CommandClass.DgnAttributeClass
Imports CadLib.CADCommand
Imports System.Text.RegularExpressions
Imports AZFM.RevitBaseClass
Imports CADIntoLibIxreVik.FormClass
Imports CadLib.LayerClass
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports CadLib
Imports Graphics2DLib
Imports RevitLibIxreVik

Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Returns False, leaving row partly or wholly unfilled, when the element is gone or a footing,
    ''' pile or column has no union-block section; otherwise returns True. Kinds with no branch
    ''' below, such as rooms and separation joints, get only Elem and Name.
    ''' </summary>
    Private Function GetRowData(inspects As InspectClass, ByRef row As InspectRowClass) As Boolean
        ' Matches a parenthesised size such as "(400×600)" or "(500x)"; for example "KZ1(400×600)"
        ' becomes "KZ1" after Replace and Trim.
        Dim reg = New Regex("\(\d*[×Xx]\d*\)")
        Dim ele = m_doc.GetElement(inspects.InsId)
        If ele Is Nothing Then Return False
        row.Elem = "id:" & ele.Id.IntegerValue.ToString
        row.Name = reg.Replace(ele.Name, "").Trim

        ' Double negation reduces to: Kind is isolated footing, pile foundation or column.
        If Not (Kind <> "独立基础" AndAlso Kind <> "桩基") OrElse Kind = "柱" Then
            Dim eleFamily As FamilySymbol = m_doc.GetElement(ele.GetTypeId)
            Dim SameJM As GraphicsBlock = Nothing

            ' The section graphic of the family type decides whether the size is read as
            ' rectangular, circular or irregular.
            Graphics2D.GetGraphy(m_doc, m_app, eleFamily, SameJM)
            If SameJM Is Nothing Then Return False
            If TypeOf SameJM Is UnionBlock = False Then Return False
            Dim union As UnionBlock = SameJM
            Dim jmsize$
            Dim Widths As Double
            Dim Heights As Double
            If GraphicsMathLib.SameGraphyClass.GetJMType(union) = "矩形" Then
                If Kind = "柱" Then
                    If RevitVersionClass.GetElemParameter(eleFamily, "b") IsNot Nothing Then
                        ' 304.8 converts Revit's internal feet to millimetres, and CInt rounds.
                        ' For example b = 1.3123 ft gives 400, so with h = 600 the size reads
                        ' "400x600".
                        Widths = CInt(RevitVersionClass.GetElemParameter(eleFamily, "b").AsDouble * 304.8)
                        Heights = CInt(RevitVersionClass.GetElemParameter(eleFamily, "h").AsDouble * 304.8)
                    Else
                        Graphics2D.GetPoleWidthHeight(m_doc, m_app, eleFamily, Heights, Widths, 0)
                    End If
                Else
                    ' Footings and piles use width and length parameters instead of b and h;
                    ' length goes into Heights, so the size reads width x length.
                    If RevitVersionClass.GetElemParameter(eleFamily, "宽度") IsNot Nothing Then
                        Widths = CInt(RevitVersionClass.GetElemParameter(eleFamily, "宽度").AsDouble * 304.8)
                        Heights = CInt(RevitVersionClass.GetElemParameter(eleFamily, "长度").AsDouble * 304.8)
                    Else
                        Graphics2D.GetPoleWidthHeight(m_doc, m_app, eleFamily, Heights, Widths, 0)
                    End If
                End If
                jmsize = Widths & "x" & Heights
                row.Size = jmsize
            ElseIf GraphicsMathLib.SameGraphyClass.GetJMType(union) = "圆形" Then
                ' A column (柱) reads "b", any other kind "半径".
                Dim radiusParam = RevitVersionClass.GetElemParameter(eleFamily, If(Kind = "柱", "b", "半径"))
                If radiusParam IsNot Nothing Then
                    ' Unlike the rectangular case this value is not rounded, so it can show
                    ' decimals.
                    row.Size = (radiusParam.AsDouble * 304.8).ToString
                Else
                    Dim jmangle As Double = 0
                    ' Only the angle output is used here; width and height are passed as Nothing.
                    Graphics2D.GetPoleWidthHeight(m_doc, m_app, eleFamily, Nothing, Nothing, jmangle)
                    row.Size = ElevationLib.MemoryProperDataClass.GetPoleRadius(eleFamily, jmangle)
                End If
            Else
                ' Irregular sections get this label instead of a number.
                row.Size = "异形"
            End If

            If Kind = "独立基础" Then
                If RevitVersionClass.GetElemParameter(eleFamily, "厚度") IsNot Nothing Then
                    Dim d = CInt(RevitVersionClass.GetElemParameter(eleFamily, "厚度").AsDouble * 304.8).ToString
                    row.Ply = d
                Else
                    ' This text is shown in place of a thickness when the type has no thickness
                    ' parameter.
                    row.Ply = "表转化生成，不支持修改"
                End If
            ElseIf Kind = "桩基" Then
                Dim d As String
                ' A pile's own length parameter on the instance wins over the type's thickness.
                If RevitVersionClass.GetElemParameter(ele, "桩长度") IsNot Nothing Then
                    d = CInt(RevitVersionClass.GetElemParameter(ele, "桩长度").AsDouble * 304.8).ToString
                ElseIf RevitVersionClass.GetElemParameter(eleFamily, "厚度") IsNot Nothing Then
                    d = CInt(RevitVersionClass.GetElemParameter(eleFamily, "厚度").AsDouble * 304.8).ToString
                Else
                    d = "表转化生成，不支持修改"
                End If

                row.Ply = d
            End If
        ElseIf Kind = "建筑墙" OrElse Kind = "结构墙" Then
            Dim wall As Wall = ele
            ' Wall.Width is in feet and is stored unrounded, so a 0.656 ft wall shows about
            ' 199.95. Only walls copy the inspection's Type into the row.
            Dim d = wall.Width * 304.8
            row.Ply = d
            row.Type = inspects.Type
        ElseIf Kind = "门窗" Then
            Dim eleFamily As FamilySymbol = m_doc.GetElement(ele.GetTypeId)
            ' AsValueString returns the value formatted in the project's display units, unlike the
            ' other branches that multiply by 304.8.
            Dim w = RevitVersionClass.GetElemParameter(eleFamily, "宽度").AsValueString
            Dim jmsize$, jmelev$
            Dim h = RevitVersionClass.GetElemParameter(eleFamily, "高度").AsValueString
            jmsize = w & "x" & h
            row.Size = jmsize
            ' The sill height goes into Ply, matching the column 3 caption SetUI sets for doors
            ' and windows.
            jmelev = RevitVersionClass.GetElemParameter(ele, "底高度").AsValueString
            row.Ply = jmelev
        ElseIf Kind = "梁" OrElse Kind = "基础梁" Then
            Dim eleFamily As FamilySymbol = m_doc.GetElement(ele.GetTypeId)
            Dim beamGraph = Graphics2D.GetLocationGraphy(m_doc, m_app, ele)
            Dim Widths As Double = 0
            Dim Heights As Double = 0
            ' For a polyline location only b is checked before h is read. The other branch
            ' requires both b and h before using them.
            If TypeOf beamGraph Is PolyLineBlock Then

                If RevitVersionClass.GetElemParameter(eleFamily, "b") IsNot Nothing Then
                    Widths = CInt(RevitVersionClass.GetElemParameter(eleFamily, "b").AsDouble * 304.8)
                    Heights = CInt(RevitVersionClass.GetElemParameter(eleFamily, "h").AsDouble * 304.8)
                Else
                    Dim jmangle As Double = 0
                    Graphics2D.GetPoleWidthHeight(m_doc, m_app, eleFamily, Heights, Widths, jmangle)
                End If
                ' A beam flagged with HeightErr shows height 10, matching the "梁高为10" (beam height
                ' is 10) message in GetErrDic.
                If inspects.ErrList.Contains(IssueEnum.HeightErr) Then Heights = 10
                Dim jmsize = Widths & "x" & Heights
                row.Size = jmsize
            Else
                If RevitVersionClass.GetElemParameter(eleFamily, "b") IsNot Nothing AndAlso RevitVersionClass.GetElemParameter(eleFamily, "h") IsNot Nothing Then
                    Widths = CInt(RevitVersionClass.GetElemParameter(eleFamily, "b").AsDouble * 304.8)
                    Heights = CInt(RevitVersionClass.GetElemParameter(eleFamily, "h").AsDouble * 304.8)
                Else
                    Dim jmangle As Double = 0
                    Graphics2D.GetPoleWidthHeight(m_doc, m_app, eleFamily, Heights, Widths, jmangle)
                End If
                If inspects.ErrList.Contains(IssueEnum.HeightErr) Then Heights = 10
                Dim jmsize = Widths & "x" & Heights
                row.Size = jmsize
            End If
        ElseIf Kind = "道面" Then
            ' Pavement thickness comes from the element instance, not its type, and is rounded to
            ' whole millimetres.
            Dim jmply = CInt(RevitVersionClass.GetElemParameter(ele, "厚度").AsDouble * 304.8).ToString
            row.Ply = jmply
        End If
        Return True
    End Function

    ''' <summary>
    ''' The Kind parameter shadows the form's Kind. Column 3 is recaptioned to the quantity
    ''' GetRowData puts in Ply for that kind. gvInspect sits at y 62 for footing, pile, column and
    ''' beam kinds and at y 37 for walls, doors and windows, and rooms. Pavement and joint kinds
    ''' leave it where it was.
    ''' </summary>
    Private Sub SetUI(Kind As String)
        Select Case Kind
            Case "独立基础", "桩基"
                GridView1.Columns(3).Visible = True
                If Kind = "桩基" Then
                    GridView1.Columns(3).Caption = "长度(mm)"
                Else
                    GridView1.Columns(3).Caption = "厚度(mm)"
                End If
                GridView1.Columns(4).Visible = False
                GridView1.Columns(1).VisibleIndex = 1
                GridView1.Columns(2).VisibleIndex = 2
                GridView1.Columns(3).VisibleIndex = 3
                gvInspect.Location = New Point(138, 62)
            Case "柱", "基础梁", "梁"
                GridView1.Columns(3).Visible = False
                GridView1.Columns(4).Visible = False
                GridView1.Columns(1).VisibleIndex = 1
                GridView1.Columns(2).VisibleIndex = 2
                gvInspect.Location = New Point(138, 62)
            Case "建筑墙", "结构墙"
                GridView1.Columns(2).Visible = False
                GridView1.Columns(3).Visible = True
                GridView1.Columns(3).Caption = "墙厚(mm)"
                GridView1.Columns(4).Visible = True
                GridView1.Columns(1).VisibleIndex = 1
                GridView1.Columns(3).VisibleIndex = 3
                GridView1.Columns(4).VisibleIndex = 4
                gvInspect.Location = New Point(138, 37)
            Case "门窗"
                GridView1.Columns(3).Visible = True
                GridView1.Columns(3).Caption = "门底/窗台高度(mm)"
                GridView1.Columns(4).Visible = False
                GridView1.Columns(1).VisibleIndex = 1
                GridView1.Columns(2).VisibleIndex = 2
                GridView1.Columns(3).VisibleIndex = 3
                gvInspect.Location = New Point(138, 37)
            Case "房间"
                GridView1.Columns(4).Visible = False
                GridView1.Columns(1).VisibleIndex = 1
                GridView1.Columns(2).Visible = False
                GridView1.Columns(3).Visible = False
                GridView1.Columns(5).VisibleIndex = 2
                gvInspect.Location = New Point(138, 37)
            Case "道面"
                GridView1.Columns(2).Visible = False
                GridView1.Columns(4).Visible = False
                GridView1.Columns(3).Visible = True
                GridView1.Columns(3).Caption = "板厚(mm)"
                GridView1.Columns(1).VisibleIndex = 1
                GridView1.Columns(3).VisibleIndex = 3
            Case "分隔缝"
                GridView1.Columns(2).Visible = False
                GridView1.Columns(4).Visible = False
                GridView1.Columns(3).Visible = False
                GridView1.Columns(1).VisibleIndex = 1
        End Select
        ' This runs after every case, including unknown kinds that change nothing else.
        GridView1.Columns(5).VisibleIndex = 5
    End Sub

    ''' <summary>
    ''' Builds a new dictionary on each call, so callers may change it freely. An unknown kind gets
    ''' an empty one. The same code can carry different text per kind, such as HeightErr for beams
    ''' versus pavement.
    ''' </summary>
    Private Function GetErrDic(Kind As String) As Dictionary(Of IssueEnum, String)
        Dim result As New Dictionary(Of IssueEnum, String)
        Select Case Kind
            Case "独立基础", "柱", "桩基"
                result.Add(IssueEnum.NonNameErr, "无名称构件")
                result.Add(IssueEnum.SizeErr, "尺寸与底图不符")
                result.Add(IssueEnum.NameErr, "未使用名称")
                result.Add(IssueEnum.NonLineErr, "未使用边线")
                result.Add(IssueEnum.GreaterAreaErr, "大于可生成面积")
                result.Add(IssueEnum.LessAreaErr, "小于可生成面积")
                result.Add(IssueEnum.LessPeriErr, "小于可生成周长")
                result.Add(IssueEnum.GreaterPeriErr, "大于可生成周长")
            Case "基础梁", "梁"
                result.Add(IssueEnum.NonNameErr, "无名称构件")
                result.Add(IssueEnum.SizeErr, "梁宽与图形不符")
                result.Add(IssueEnum.HeightErr, "梁高为10")
                result.Add(IssueEnum.NameErr, "未使用名称")
                result.Add(IssueEnum.NotChangeErr, "图形未识别")
            Case "建筑墙", "结构墙"
                result.Add(IssueEnum.NameErr, "未使用名称")
                result.Add(IssueEnum.NonLineErr, "未使用边线")
            Case "门窗"
                result.Add(IssueEnum.NameErr, "未使用名称")
                result.Add(IssueEnum.NotChangeErr, "图形未识别")
                result.Add(IssueEnum.NonLineErr, "未使用边线")
                result.Add(IssueEnum.NonOnHostErr, "无依附的墙体")

            Case "房间"
                result.Add(IssueEnum.NameErr, "未使用房间名称，请确认房间区域是否闭合")
                result.Add(IssueEnum.NonNameErr, "无名称房间，请核对房间名称")
                result.Add(IssueEnum.NonLineErr, "布置房间重合，请核对房间布置情况")
            Case "道面"
                result.Add(IssueEnum.NonLineErr, "未使用边线")
                ' For pavement, HeightErr means an endpoint without elevation, not a beam height.
                result.Add(IssueEnum.HeightErr, "端点无高程")
            Case "分隔缝"
                result.Add(IssueEnum.NonLineErr, "线未转化成功")
                result.Add(IssueEnum.NonOnHostErr, "分隔缝未平板顶")
        End Select
        Return result
    End Function
End Class
