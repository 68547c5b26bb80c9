' Turns a list of inspection results into grid rows for the current Kind, then filters those rows
' by the issue checkboxes. LoadUI walks each InspectClass and picks a row builder from its
' ErrList: GetRowData, NoNameAndSizeErr, GetNameErr or GetNotChangeData. GetGrapData serialises
' leftover CAD geometry into the row's Elem text. Rows share the form's errDic, which maps
' IssueEnum values to issue text, and the NonLineIndex, NotChangeIndex and NotOnHostIndex counters
' that number generated names. GetData and GetDataSource later match rows against the checkboxes
' by splitting Issue on "," and reverse-looking-up the pieces in errDic, so issue text must stay
' comma-joined errDic values.
Imports CadLib
Imports RebarFunc
Imports DevExpress.XtraEditors
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports FuncIxreVik
Imports ComponentLib.CADComponentMath
Imports GraphicsMathLib
Imports RebarChange
Imports System.Windows
Imports ProjectXmlAndImge
Imports ComponentFunctionLib
Imports RevitLibIxreVik
Imports Microsoft.Web.WebView2.Core
Imports CxFmRevitBase.FileExport.Xy

Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Rebuilds rowList from scratch and binds it to gvInspect. Index counts only items that reach
    ''' the end of the loop body, because every Continue For also skips the Index += 1. Row IDs can
    ''' therefore have gaps, for example when GetRowData returns False or no branch matches.
    ''' </summary>
    Private Sub LoadUI(inspectList As List(Of InspectClass))
        rowList = New List(Of InspectRowClass)
        Dim Index As Integer = 0
        Select Case Kind
            ' Kinds not listed here or under "房间" leave rowList empty, and an empty list is still
            ' bound to the grid.
            Case "独立基础", "桩基", "柱", "建筑墙", "结构墙", "门窗", "梁", "基础梁", "道面", "分隔缝"
                For Each inspects In inspectList
                    Dim row As New InspectRowClass
                    row.Kind = Kind
                    ' An item with no errors becomes a "无" row, but only if it has an element id
                    ' and GetRowData accepts it.
                    If inspects.ErrList.Count = 0 Then
                        If inspects.InsId Is Nothing Then
                            Continue For
                        Else
                            If GetRowData(inspects, row) Then
                                row.ID = Index
                                row.Issue = "无"
                                rowList.Add(row)
                            End If
                        End If
                    Else
                        Dim value As String = Nothing
                        ' NonNameErr, SizeErr and HeightErr take priority over every other error.
                        ' The row is added even if GetRowData inside NoNameAndSizeErr fails, in
                        ' which case the row has only Kind set.
                        If inspects.ErrList.Contains(IssueEnum.NonNameErr) OrElse inspects.ErrList.Contains(IssueEnum.SizeErr) OrElse inspects.ErrList.Contains(IssueEnum.HeightErr) Then
                            If inspects.InsId Is Nothing Then
                                Continue For
                            Else
                                NoNameAndSizeErr(inspects, row, value)
                                row.ID = Index
                                rowList.Add(row)
                            End If
                        Else

                            ' Only the first matching branch runs, in this order: NameErr,
                            ' NotChangeErr, NonOnHostErr, then the area and perimeter errors
                            ' together with NonLineErr. An ErrList matching none of them adds no
                            ' row but still advances Index.
                            If inspects.ErrList.Contains(IssueEnum.NameErr) Then
                                row.ID = Index
                                GetNameErr(inspects, row, value)
                                rowList.Add(row)
                            ElseIf inspects.ErrList.Contains(IssueEnum.NotChangeErr) Then
                                ' GetNotChangeData returns False when the item has no serialisable
                                ' geometry, so the item is dropped without consuming an Index.
                                If Not GetNotChangeData(inspects, row, value, "图形") Then
                                    Continue For
                                End If
                                row.ID = Index
                                rowList.Add(row)
                            ElseIf inspects.ErrList.Contains(IssueEnum.NonOnHostErr) Then
                                If Not GetNotChangeData(inspects, row, value, "无宿主") Then
                                    Continue For
                                End If
                                row.ID = Index
                                rowList.Add(row)
                            ElseIf inspects.ErrList.Contains(IssueEnum.GreaterAreaErr) OrElse inspects.ErrList.Contains(IssueEnum.LessAreaErr) OrElse inspects.ErrList.Contains(IssueEnum.LessPeriErr) OrElse inspects.ErrList.Contains(IssueEnum.GreaterPeriErr) OrElse inspects.ErrList.Contains(IssueEnum.NonLineErr) Then
                                If Not GetNotChangeData(inspects, row, value, "边线") Then
                                    Continue For
                                End If
                                row.ID = Index
                                rowList.Add(row)
                            End If
                        End If
                    End If
                    ' Reached by every item that was not skipped with Continue For, whether or not
                    ' a row was added.
                    Index += 1
                Next
            Case "房间"
                ' For rooms, the first matching error among NonNameErr, NonLineErr, NameErr and
                ' Succes decides the row. An item carrying none of these adds nothing but still
                ' advances Index.
                For Each inspects In inspectList
                    Dim row As New InspectRowClass
                    row.Kind = Kind
                    Dim value As String = Nothing
                    If inspects.ErrList.Contains(IssueEnum.NonNameErr) Then
                        If inspects.InsId Is Nothing Then
                            Continue For
                        Else
                            row.Name = inspects.Type
                            row.Elem = "id:" & inspects.InsId.IntegerValue.ToString
                            row.ID = Index
                            row.Issue = "无名称房间，请核对房间名称"
                            rowList.Add(row)
                        End If
                    ElseIf inspects.ErrList.Contains(IssueEnum.NonLineErr) Then
                        row.Name = inspects.Type
                        ' Joins every overlapping room id into one Elem string. For example, ids
                        ' 12 and 34 give "List:12,34". An empty InsIdList leaves Elem unset.
                        For i = 0 To inspects.InsIdList.Count - 1
                            If i = 0 Then
                                row.Elem = "List:" & inspects.InsIdList(0).IntegerValue
                            Else
                                row.Elem &= "," & inspects.InsIdList(i).IntegerValue
                            End If
                        Next
                        row.ID = Index
                        row.Issue = "布置房间重合，请核对房间布置情况"
                        rowList.Add(row)
                    ElseIf inspects.ErrList.Contains(IssueEnum.NameErr) Then
                        Dim YDbl As Double
                        ' Picks which side of the text's bounding box to report. Angles within 5
                        ' of 180, and angles within 5 of 0, use the X extent. Any other angle uses
                        ' the Y extent: 90 gives YMax−YMin, and 358 also takes the Y branch
                        ' because it is compared with 0, not 360.
                        If (Math.Abs(inspects.TextObj.Angle - 180) <= 5) Then
                            YDbl = Math.Abs(inspects.TextObj.MBR.XMax - inspects.TextObj.MBR.XMin)
                        ElseIf (Math.Abs(inspects.TextObj.Angle - 0) > 5) Then
                            YDbl = Math.Abs(inspects.TextObj.MBR.YMax - inspects.TextObj.MBR.YMin)
                        Else
                            YDbl = Math.Abs(inspects.TextObj.MBR.XMax - inspects.TextObj.MBR.XMin)
                        End If
                        ' Elem text for a text object has the form "XY:x,y,angle,extent", for
                        ' example "XY:100,200,90,35".
                        row.Elem = "XY:" & inspects.TextObj.X & "," & inspects.TextObj.Y & "," & inspects.TextObj.Angle & "," & YDbl.ToString
                        row.Name = inspects.Type
                        row.ID = Index
                        row.Issue = "未使用房间名称，请确认房间区域是否闭合"
                        rowList.Add(row)
                    ElseIf inspects.ErrList.Contains(IssueEnum.Succes) Then
                        If inspects.InsId Is Nothing Then
                            Continue For
                        Else
                            row.Name = inspects.Type
                            row.Elem = "id:" & inspects.InsId.IntegerValue.ToString
                            row.ID = Index
                            row.Issue = "无问题，正确布置房间"
                            rowList.Add(row)
                        End If
                    End If
                    Index += 1
                Next
        End Select
        ' The list is bound first and sorted afterwards. List.Sort() with no comparer needs
        ' InspectRowClass to be comparable, or it throws InvalidOperationException.
        gvInspect.DataSource = rowList
        Me.GridView1.RefreshData()
        rowList.Sort()
    End Sub

    ''' <summary>
    ''' The issue text and element colouring are applied only when GetRowData succeeds. The caller
    ''' adds the row either way.
    ''' </summary>
    Private Sub NoNameAndSizeErr(inspects As InspectClass, ByRef row As InspectRowClass, ByRef value As String)
        row.Kind = Kind
        If GetRowData(inspects, row) Then
            For Each err As IssueEnum In inspects.ErrList
                ' Each mapped error is put in front of the existing text, so ErrList [A, B] yields
                ' "textB,textA". Errors missing from errDic add nothing.
                If errDic.TryGetValue(err, value) Then
                    If String.IsNullOrEmpty(row.Issue) Then
                        row.Issue = value
                    Else
                        row.Issue = value & "," & row.Issue
                    End If
                End If
            Next
            ' SizeErr colouring wins over NonNameErr, because an element carrying both errors is
            ' coloured purple, not blue.
            If inspects.ErrList.Contains(IssueEnum.SizeErr) Then
                Dim familyName As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(inspects.InsId), "构件类型", m_doc)
                RevitCPUClass.SetElemColor(m_doc.GetElement(inspects.InsId), New Autodesk.Revit.DB.Color(System.Drawing.Color.Purple.R, System.Drawing.Color.Purple.G, System.Drawing.Color.Purple.B))
            ElseIf inspects.ErrList.Contains(IssueEnum.NonNameErr) Then
                Dim famileName As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(inspects.InsId), "构件类型", m_doc)
                RevitCPUClass.SetElemColor(m_doc.GetElement(inspects.InsId), New Autodesk.Revit.DB.Color(System.Drawing.Color.Blue.R, System.Drawing.Color.Blue.G, System.Drawing.Color.Blue.B))
            Else
                ' The blue height and host colouring applies only to "道面" and "分隔缝". Other kinds
                ' with just HeightErr keep their colour.
                If Kind = "道面" OrElse Kind = "分隔缝" Then
                    If inspects.ErrList.Contains(IssueEnum.HeightErr) OrElse inspects.ErrList.Contains(IssueEnum.NonOnHostErr) Then
                        RevitCPUClass.SetElemColor(m_doc.GetElement(inspects.InsId), New Autodesk.Revit.DB.Color(System.Drawing.Color.Blue.R, System.Drawing.Color.Blue.G, System.Drawing.Color.Blue.B))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a row for a name text that found no element. Elem locates the text with the same
    ''' angle-based extent rule as the room branch of LoadUI, and Size, Ply and, for walls, Type are
    ''' set to "无".
    ''' </summary>
    Private Sub GetNameErr(inspects As InspectClass, ByRef row As InspectRowClass, ByRef value As String)

        Dim YDbl As Double
        If (Math.Abs(inspects.TextObj.Angle - 180) <= 5) Then
            YDbl = Math.Abs(inspects.TextObj.MBR.XMax - inspects.TextObj.MBR.XMin)
        ElseIf (Math.Abs(inspects.TextObj.Angle - 0) > 5) Then
            YDbl = Math.Abs(inspects.TextObj.MBR.YMax - inspects.TextObj.MBR.YMin)
        Else
            YDbl = Math.Abs(inspects.TextObj.MBR.XMax - inspects.TextObj.MBR.XMin)
        End If
        row.Elem = "XY:" & inspects.TextObj.X & "," & inspects.TextObj.Y & "," & inspects.TextObj.Angle & "," & YDbl.ToString
        row.Name = inspects.TextObj.TextStr
        row.Kind = Kind
        row.Size = "无"
        row.Ply = "无"
        If Kind = "建筑墙" OrElse Kind = "结构墙" Then
            row.Type = "无"
        End If
        ' Issue is assembled in reverse ErrList order from errDic, the same way as in
        ' NoNameAndSizeErr.
        For Each err As IssueEnum In inspects.ErrList
            If errDic.TryGetValue(err, value) Then

                If String.IsNullOrEmpty(row.Issue) Then
                    row.Issue = value
                Else
                    row.Issue = value & "," & row.Issue
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Same row layout as the "边线" case of GetNotChangeData, except that it does not check for
    ''' empty geometry. It always consumes a NonLineIndex number.
    ''' </summary>
    Private Sub GetNonGrapData(inspects As InspectClass, ByRef row As InspectRowClass, ByRef value As String)
        Dim Elem As String = Nothing
        Elem = GetGrapData(inspects.NoUseObj)

        row.Elem = Elem
        row.Name = Kind & "边线" & NonLineIndex.ToString
        row.Size = "无"
        row.Ply = "无"
        row.Kind = Kind
        If Kind = "建筑墙" OrElse Kind = "结构墙" Then
            row.Type = "无"
        End If
        For Each err As IssueEnum In inspects.ErrList
            If errDic.TryGetValue(err, value) Then
                If String.IsNullOrEmpty(row.Issue) Then
                    row.Issue = value
                Else
                    row.Issue = value & "," & row.Issue
                End If
            End If
        Next
        NonLineIndex += 1
    End Sub

    ''' <summary>
    ''' Serialises the item's NoUseObj into Elem and names the row after the chosen counter. For
    ''' example, with Kind "梁" and NotChangeIndex 3, the "图形" case gives Name "梁图形3" and the counter
    ''' becomes 4. A typeStr outside the three handled values leaves Name unset.
    ''' </summary>
    Private Function GetNotChangeData(inspects As InspectClass, ByRef row As InspectRowClass, ByRef value As String, typeStr As String) As Boolean
        Dim Elem As String = Nothing
        Elem = GetGrapData(inspects.NoUseObj)
        ' No recognised geometry means no row, and no counter is advanced.
        If String.IsNullOrEmpty(Elem) Then
            Return False
        End If
        row.Elem = Elem
        If typeStr = "边线" Then
            row.Name = Kind & "边线" & NonLineIndex.ToString
            NonLineIndex += 1
        ElseIf typeStr = "图形" Then
            row.Name = Kind & "图形" & NotChangeIndex.ToString
            NotChangeIndex += 1
        ElseIf typeStr = "无宿主" Then
            row.Name = Kind & "无宿主" & NotOnHostIndex.ToString
            NotOnHostIndex += 1
        End If
        row.Kind = Kind
        row.Size = "无"
        row.Ply = "无"
        If Kind = "建筑墙" OrElse Kind = "结构墙" Then
            row.Type = "无"
        End If
        For Each err As IssueEnum In inspects.ErrList
            If errDic.TryGetValue(err, value) Then
                If String.IsNullOrEmpty(row.Issue) Then
                    row.Issue = value
                Else
                    row.Issue = value & "," & row.Issue
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Encodes geometry as text. A union becomes "Union:" followed by ";"-terminated "Line:",
    ''' "Arc:" or "Ellipse:" entries. A single polyline or ellipse gives one entry with no trailing
    ''' ";". Any other block type returns Nothing.
    ''' </summary>
    Private Function GetGrapData(NoUseObj As CadLib.GraphicsBlock) As String
        If NoUseObj Is Nothing Then
            Return Nothing
        End If
        Dim Elem As String = Nothing
        ' The concatenation starts from Nothing, which VB treats as an empty string, so a union
        ' with no recognised children still returns the non-empty "Union:".
        If TypeOf NoUseObj Is UnionBlock Then
            Elem += "Union:"
            For Each item As CadLib.GraphicsBlock In CType(NoUseObj, UnionBlock).data
                ' Only the begin and end points of a polyline are written, so intermediate
                ' vertices are not kept in the text.
                If TypeOf item Is PolyLineBlock Then
                    Dim BegPoint, EndPoint As PointDouble
                    item.GetBegEndPoint(BegPoint, EndPoint)
                    Elem += "Line:" & BegPoint.X.ToString & "/" & BegPoint.Y.ToString & "," & EndPoint.X.ToString & "/" & EndPoint.Y.ToString & ";"
                ElseIf TypeOf item Is ArcBlock Then
                    Dim Circle As CadLib.ArcBlock = item
                    ' Radius and centre are derived from the arc's bounding rectangle, not read
                    ' from the arc itself.
                    Dim Radiu As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(item.DblMbr)
                    Dim Point As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(item.DblMbr)
                    Dim BegPoint, EndPoint As PointDouble
                    Circle.GetBegEndPoint(BegPoint, EndPoint)
                    ' Both angles are mirrored as 360 minus the angle, and the end angle is
                    ' written first. For example, StartAng 30 and EndAng 120 become EndAng 240 and
                    ' StartAng 330, giving "Arc:cx/cy,240,330,r;".
                    Dim EndAng = 360 - Circle.EndAng
                    Dim StartAng = 360 - Circle.StartAng
                    ' When the mirrored angles match within the tolerance argument 1, the arc is
                    ' treated as closed and written in the Ellipse layout with its begin and end
                    ' points.
                    If ComponentLib.CADComponentMath.IsSameAngle(EndAng, StartAng, 1) = False Then
                        Elem &= "Arc:" & Point.X & "/" & Point.Y & "," & EndAng & "," & StartAng & "," & Radiu & ";"
                    Else
                        Elem &= "Ellipse:" & Point.X & "/" & Point.Y & "," & BegPoint.X & "/" & BegPoint.Y & "," & EndPoint.X & "/" & EndPoint.Y & "," & Radiu & ";"
                    End If
                ElseIf TypeOf item Is EllipseBlock Then
                    Dim Circle As CadLib.EllipseBlock = item
                    Dim Radiu As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(item.DblMbr)
                    Dim Point As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(item.DblMbr)
                    Dim BegPoint, EndPoint As PointDouble
                    item.GetBegEndPoint(BegPoint, EndPoint)
                    Elem &= "Ellipse:" & Point.X & "/" & Point.Y & "," & BegPoint.X & "/" & BegPoint.Y & "," & EndPoint.X & "/" & EndPoint.Y & "," & Radiu & ";"
                End If
            Next
        ElseIf TypeOf NoUseObj Is PolyLineBlock Then
            Elem += "Line:"
            Dim BegPoint, EndPoint As PointDouble
            NoUseObj.GetBegEndPoint(BegPoint, EndPoint)
            Elem += BegPoint.X.ToString & "/" & BegPoint.Y.ToString & "," & EndPoint.X.ToString & "/" & EndPoint.Y.ToString
        ElseIf TypeOf NoUseObj Is EllipseBlock Then
            ' Ellipse layout is centre, begin point, end point and radius:
            ' "Ellipse:cx/cy,bx/by,ex/ey,r".
            Elem += "Ellipse:"
            Dim Circle As CadLib.EllipseBlock = NoUseObj
            Dim Radiu As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(NoUseObj.DblMbr)
            Dim Point As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(NoUseObj.DblMbr)
            Dim BegPoint, EndPoint As PointDouble
            Circle.GetBegEndPoint(BegPoint, EndPoint)
            Elem &= Point.X & "/" & Point.Y & "," & BegPoint.X & "/" & BegPoint.Y & "," & EndPoint.X & "/" & EndPoint.Y & "," & Radiu
        ElseIf TypeOf NoUseObj Is ArcBlock Then
            ' A lone arc follows the same mirroring and closed-arc rule as an arc inside a union.
            Dim Circle As CadLib.ArcBlock = NoUseObj
            Dim Radiu As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(NoUseObj.DblMbr)
            Dim Point As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(NoUseObj.DblMbr)
            Dim BegPoint, EndPoint As PointDouble
            Circle.GetBegEndPoint(BegPoint, EndPoint)
            Dim EndAng = 360 - Circle.EndAng
            Dim StartAng = 360 - Circle.StartAng
            If ComponentLib.CADComponentMath.IsSameAngle(EndAng, StartAng, 1) = False Then
                Elem &= "Arc:" & Point.X & "/" & Point.Y & "," & EndAng & "," & StartAng & "," & Radiu & ";"
            Else
                Elem &= "Ellipse:" & Point.X & "/" & Point.Y & "," & BegPoint.X & "/" & BegPoint.Y & "," & EndPoint.X & "/" & EndPoint.Y & "," & Radiu
            End If
        End If
        Return Elem
    End Function

    ''' <summary>
    ''' Builds the filtered grid list from SourceList. Each checkbox's Tag must hold the IssueEnum
    ''' it filters on. Rows are added at most once because every stage checks Contains first, and
    ''' chbHUnName runs last so it can remove rows added by any earlier stage.
    ''' </summary>
    Private Sub GetData(InspectRowList As List(Of InspectForm.InspectRowClass), SourceList As List(Of InspectForm.InspectRowClass))
        GetDataSource(chbNonName.Checked, CType(chbNonName.Tag, IssueEnum), InspectRowList, SourceList)

        GetDataSource(chbName.Checked, CType(chbName.Tag, IssueEnum), InspectRowList, SourceList)

        GetDataSource(chbNonLine.Checked, CType(chbNonLine.Tag, IssueEnum), InspectRowList, SourceList)

        GetDataSource(chbNonSize.Checked, CType(chbNonSize.Tag, IssueEnum), InspectRowList, SourceList)
        ' Issue is split on the ASCII comma only. "无问题，正确布置房间" contains a full-width comma, so it
        ' survives as a single piece and can be matched whole.
        If chbSucce.Checked Then
            For i = SourceList.Count - 1 To 0 Step -1
                Dim inspectrow As InspectRowClass = SourceList(i)
                If String.IsNullOrEmpty(inspectrow.Issue) Then
                    Continue For
                ElseIf InspectRowList.Contains(inspectrow) Then
                    Continue For
                End If
                ' For example, the Issue "无名称构件,梁高为10" splits into two values, and each value is
                ' tested separately.
                Dim values As String() = inspectrow.Issue.Split(",")
                If values.Contains("无") OrElse values.Contains("无问题，正确布置房间") Then
                    InspectRowList.Add(SourceList(i))
                End If
            Next
        End If
        ' Rows that are fully "无", and rows that carry both "无名称构件" and "梁高为10", are excluded
        ' here. Any other row with one of the listed geometry or host texts is added.
        If chbNoChange.Checked Then
            For i = SourceList.Count - 1 To 0 Step -1
                Dim inspectrow As InspectRowClass = SourceList(i)
                If String.IsNullOrEmpty(inspectrow.Issue) Then
                    Continue For
                ElseIf InspectRowList.Contains(inspectrow) Then
                    Continue For
                End If
                Dim values As String() = inspectrow.Issue.Split(",")
                If values.Contains("无") Then
                    Continue For
                ElseIf values.Contains("无名称构件") AndAlso values.Contains("梁高为10") Then
                    Continue For
                ElseIf values.Contains("大于可生成面积") OrElse
                        values.Contains("小于可生成面积") OrElse
                        values.Contains("大于可生成周长") OrElse
                        values.Contains("小于可生成周长") OrElse
                        values.Contains("梁高为10") OrElse
                        values.Contains("无依附的墙体") OrElse
                        values.Contains("端点无高程") OrElse
                        values.Contains("分隔缝未平板顶") Then
                    InspectRowList.Add(SourceList(i))
                End If
            Next
        End If
        ' Removes rows containing "无名称构件" from the list built so far. Iterating backwards keeps
        ' RemoveAt from shifting rows that have not been visited yet.
        If chbHUnName.Checked Then
            For i = InspectRowList.Count - 1 To 0 Step -1
                Dim inspectrow As InspectRowClass = InspectRowList(i)
                If String.IsNullOrEmpty(inspectrow.Issue) Then
                    Continue For
                End If
                Dim values As String() = inspectrow.Issue.Split(",")
                If values.Contains("无名称构件") Then
                    InspectRowList.RemoveAt(i)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Adds to InspectRowList every SourceList row whose comma-split Issue contains text that
    ''' errDic maps to tag. Rows are added in SourceList order, and rows with empty Issue, rows
    ''' already present, and rows containing "无" are skipped.
    ''' </summary>
    Private Sub GetDataSource(Checked As Boolean, tag As IssueEnum, InspectRowList As List(Of InspectForm.InspectRowClass), SourceList As List(Of InspectForm.InspectRowClass))
        If Checked Then
            For i As Integer = 0 To SourceList.Count - 1
                Dim inspectrow As InspectRowClass = SourceList(i)

                If String.IsNullOrEmpty(inspectrow.Issue) Then

                    Continue For
                ElseIf InspectRowList.Contains(inspectrow) Then

                    Continue For
                End If
                Dim values As String() = inspectrow.Issue.Split(",")
                If values.Contains("无") Then

                    Continue For

                End If
                For Each value In values
                    ' Reverse lookup from issue text to IssueEnum. If several keys share the same
                    ' text, only the first returned key is compared with tag.
                    Dim selValue = From n In errDic Where n.Value = value Select n.Key
                    If selValue Is Nothing OrElse selValue.ToList.Count = 0 Then
                        Continue For
                    ElseIf selValue.First = tag Then
                        InspectRowList.Add(SourceList(i))
                        Exit For
                    End If
                Next

            Next

        End If
    End Sub
End Class
