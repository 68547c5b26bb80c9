' Draws a grid of reinforcement section details into the active Revit view, one detail per
' PoleBmpDataClass in SelectListObj, when the external event runs Execute. Execute opens one
' transaction and calls the public DrawPoleBmp. That method first finds or creates the fill, text
' and dimension types it needs, then lays the details out in rows of RowCount. For each item the
' private DrawPoleBmp overload draws the section, rebar dots and hoops and fills a shared list of
' edge lines, which the dimension and tag helpers then read. When isCheck is True it adds a table
' grid with labels instead of tags. The Shared doc and progressManage must be set before any
' helper runs, because the helpers read them instead of taking parameters.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB
Imports CadLib
Imports System.Drawing.Text
Imports RevitLibIxreVik

Public Class DrawPoleBmpEventHandlerClass
    Implements IExternalEventHandler
    ''' <summary>
    ''' Items to draw, in layout order; the list index decides each item's row and column in the
    ''' grid.
    ''' </summary>
    Public SelectListObj As New List(Of PoleBmpDataClass)
    ''' <summary>
    ''' Number of details per row before the layout wraps to a new row; also the table's column
    ''' count. It is used in Mod, so it must not be zero.
    ''' </summary>
    Public RowCount As Integer = 10
    ''' <summary>
    ''' When False, each detail gets tags and no table is drawn; when True, the tags are skipped and
    ''' the table is drawn.
    ''' </summary>
    Public IsCheck As Boolean = False
    ''' <summary>
    ''' Picked insertion point for the top-left detail; only its X and Y are used.
    ''' </summary>
    Public ptxyz As XYZ
    ''' <summary>
    ''' Shared document that DrawPoleTable, SetTagStyle, JudgeIsRectangle and the tag helpers use,
    ''' so it must be assigned before the event is raised.
    ''' </summary>
    Public Shared doc As Document
    Public frm As PoleTableFrm
    ''' <summary>
    ''' Progress bar created anew by each Execute; DrawPoleBmp calls StartProgress on it, so it must
    ''' exist before that method runs.
    ''' </summary>
    Public Shared progressManage As ComponentFunctionLib.ProgressClass1
    Public Shared _currentValue As Double = 0
    ''' <summary>
    ''' Share of 100 added per drawn item, e.g. 4 items give 25 each.
    ''' </summary>
    Public Shared valuePerTime As Double

    ''' <summary>
    ''' Setting this value also moves the progress bar when one exists, so every CurrentValue
    ''' assignment updates the display.
    ''' </summary>
    Public Shared Property CurrentValue As Double
        Get
            Return _currentValue
        End Get
        Set(ByVal value As Double)
            _currentValue = value
            If Not IsNothing(progressManage) Then
                progressManage.SetProgress("", value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Runs inside Revit's API context when the external event is raised, wrapping all drawing in
    ''' one transaction so a failure leaves the document unchanged.
    ''' </summary>
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        '初始化进度条
        progressManage = New ComponentFunctionLib.ProgressClass1
        CurrentValue = 0
        Dim trans1 As Transaction
        ' The transaction uses the Shared doc, not the document of app, so doc must already point
        ' at the target document.
        trans1 = New Transaction(doc, "eventhing")
        Try
            trans1.Start()
            '绘制平法大样
            DrawPoleBmp(doc, app.Application, RowCount, SelectListObj, ptxyz, IsCheck)
            trans1.Commit()
            ' Set to 100 only after a successful commit, so a bar below 100 at EndProgress means
            ' the drawing failed.
            CurrentValue = 100
        Finally
            ' Reached on success and on exception; a transaction that started but never committed
            ' is rolled back, so no partial details remain.
            If trans1.HasStarted() AndAlso Not trans1.HasEnded() Then
                trans1.RollBack()
            End If
            trans1.Dispose()
            ' The progress bar is always closed, even when DrawPoleBmp throws.
            progressManage.EndProgress()
        End Try
    End Sub


    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Label Revit uses to identify this handler; it has no effect on drawing.
        Return "Dialog Event"
    End Function


    ''' <summary>
    ''' Lays out all selected items from the pick point, drawing each detail and, when isCheck is
    ''' True, a table around them; it expects an open transaction and an existing progressManage.
    ''' </summary>
    Public Shared Sub DrawPoleBmp(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal RowCount As Integer, ByVal SelectListObj As List(Of PoleBmpDataClass), ByVal pickPointXyz As XYZ, ByVal isCheck As Boolean)
        '创建填充区域
        Dim listfillType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FilledRegionType)).ToElements
        Dim fillType As FilledRegionType = Nothing
        Dim PlaneType As FilledRegionType = Nothing
        ' The first pass finds the rebar-dot fill type by name and the second finds the section
        ' fill type; each stops at the first match.
        For Each fillTypeEle In listfillType
            If fillTypeEle.Name = "插筋填充区域" Then
                fillType = fillTypeEle
                Exit For
            End If
        Next
        For Each fill In listfillType
            If fill.Name = "截面填充区域" Then
                PlaneType = fill
                Exit For
            End If
        Next
        ' Missing types are built by duplicating an existing fill type, so nothing is created when
        ' the document has no fill region types at all.
        If (IsNothing(fillType) OrElse IsNothing(PlaneType)) AndAlso listfillType.Count > 0 Then
            Dim fillPattern = New FillPattern("SlabArea", FillPatternTarget.Drafting, FillPatternHostOrientation.ToView, 0.5, 0.5, 0.5)
            ' Pattern names are compared after removing spaces, ASCII and full-width brackets and
            ' angle brackets, so spacing and bracket variants of the solid fill name still match.
            Dim fillpatternEle As FillPatternElement = New FilteredElementCollector(doc).OfClass(GetType(FillPatternElement)).FirstOrDefault(Function(f) f.Name.Replace(" ", "").Replace("(", "").Replace(")", "").Replace("（", "").Replace("）", "").Replace("<", "").Replace(">", "").Replace("《", "").Replace("》", "").Equals("实体填充"))
            If IsNothing(fillpatternEle) Then
                ' Without the solid fill pattern the whole draw stops here, before any element is
                ' placed, and Execute commits an empty transaction.
                Return
            End If
            Dim newfillpattern As FillPatternElement = Nothing
            ' Any exception from creating this pattern element is swallowed, so a failure here
            ' does not stop the drawing.
            Try
                newfillpattern = FillPatternElement.Create(doc, fillPattern)
            Catch ex As Exception

            End Try

            ' A new rebar-dot type is made red in foreground and background with the solid
            ' pattern; the color is written only when it differs from red.
            If IsNothing(fillType) Then
                fillType = CType(listfillType(0), FilledRegionType).Duplicate("插筋填充区域")

                RevitVersionClass.FilledRegionTypeBackground(fillType, False)
                Dim filltytpecolor = New Color(RevitVersionClass.GetFilledRegionTypeColor(fillType).Red, RevitVersionClass.GetFilledRegionTypeColor(fillType).Green, RevitVersionClass.GetFilledRegionTypeColor(fillType).Blue)
                If filltytpecolor.Red <> System.Drawing.Color.Red.R Or filltytpecolor.Green <> System.Drawing.Color.Red.G Or filltytpecolor.Blue <> System.Drawing.Color.Red.B Then
                    RevitVersionClass.FilledRegionTypeColor(fillType, New Color(System.Drawing.Color.Red.R, System.Drawing.Color.Red.G, System.Drawing.Color.Red.B))
                    RevitVersionClass.BackgroundPatternColor(fillType, New Color(System.Drawing.Color.Red.R, System.Drawing.Color.Red.G, System.Drawing.Color.Red.B))
                End If
                RevitVersionClass.FilledRegionTypeFillPatternId(fillType, fillpatternEle.Id)
                RevitVersionClass.FilledRegionBackgroundPatternId(fillType, fillpatternEle.Id)
            End If

            ' A new section type is set up the same way but in white, so the section body shows as
            ' a white area under the red dots.
            If IsNothing(PlaneType) Then
                PlaneType = CType(listfillType(0), FilledRegionType).Duplicate("截面填充区域")
                RevitVersionClass.FilledRegionTypeBackground(PlaneType, False)
                Dim filltytpecolor = New Color(RevitVersionClass.GetFilledRegionTypeColor(PlaneType).Red, RevitVersionClass.GetFilledRegionTypeColor(PlaneType).Green, RevitVersionClass.GetFilledRegionTypeColor(PlaneType).Blue)
                If filltytpecolor.Red <> System.Drawing.Color.White.R Or filltytpecolor.Green <> System.Drawing.Color.White.G Or filltytpecolor.Blue <> System.Drawing.Color.White.B Then
                    RevitVersionClass.FilledRegionTypeColor(PlaneType, New Color(System.Drawing.Color.White.R, System.Drawing.Color.White.G, System.Drawing.Color.White.B))
                    RevitVersionClass.BackgroundPatternColor(PlaneType, New Color(System.Drawing.Color.White.R, System.Drawing.Color.White.G, System.Drawing.Color.White.B))
                End If
                RevitVersionClass.FilledRegionTypeFillPatternId(PlaneType, fillpatternEle.Id)
                RevitVersionClass.FilledRegionBackgroundPatternId(PlaneType, fillpatternEle.Id)
            End If

        End If
        '创建平法大样标注样式
        Dim textType As TextNoteType = Nothing
        Dim textTableType As TextNoteType = Nothing
        Dim listtextType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType)).ToElements
        ' Finds or creates the detail text type and the table header text type; both are passed
        ' back ByRef.
        SetTagTextStyle(textType, textTableType, listtextType)

        '设置构件标注点
        Dim StartPtx = New XYZ(pickPointXyz.X, pickPointXyz.Y, 0)

        '获取标注样式
        Dim dimenType As DimensionType = Nothing
        Dim listDimeType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements
        ' Finds or creates the dimension type and applies its fixed settings on every call.
        SetTagStyle(dimenType, listDimeType)

        '获取图形比例
        Dim value = 25 '设置为平法大样
        Dim numrevit = value / 100
        '根据放大倍数创建X方向坐标
        Dim listX = New List(Of Double)
        ' The first two table column lines sit left of the pick point, at X − 4.921 and X − 3.281
        ' feet with numrevit 0.25.
        listX.Add(pickPointXyz.X - 19.68503937007874 * numrevit)
        listX.Add(pickPointXyz.X - 13.123359580052494 * numrevit)
        '根据放大倍数创建Y方向坐标
        Dim listY = New List(Of Double)
        Dim maxAddHeight As Double = 0
        Dim maxAddWidth = 0.0
        ' Finds the tallest section bounding box, in millimetres, among the selected items; that
        ' height sets the row pitch of the whole grid.
        For Each pole In SelectListObj
            Dim jmobj = pole.jmObj
            Dim jmMaxy = jmobj.DblMbr.YMax
            Dim jmMinY = jmobj.DblMbr.YMin
            Dim jmMaxX = jmobj.DblMbr.XMax
            Dim jmMinX = jmobj.DblMbr.XMin
            Dim nowWidth = jmMaxX - jmMinX
            Dim nowHeight = jmMaxy - jmMinY
            If nowWidth > maxAddWidth Then
            End If
            If nowHeight > maxAddHeight Then
                maxAddHeight = nowHeight
            End If
        Next
        ' Worked case: a 600 tall section gives (600 + 1400) × 4 = 8000 millimetres of row height.
        maxAddHeight += 1400 '注释高度
        maxAddHeight = maxAddHeight * 4 '一个构件的最大高度

        ' Top table line: with 8000 millimetres and numrevit 0.25 it lies 8000 / 2 / 304.8 × 0.25
        ' ≈ 3.281 feet above the pick point, dividing by 304.8 to turn millimetres into Revit's
        ' internal feet.
        listY.Add(pickPointXyz.Y + maxAddHeight / 2 / 304.8 * numrevit)
        Dim GjInfoTextTag As AnnotationSymbolType = Nothing
        Dim GjInfoTextTagSubAttach As FamilySymbol = Nothing
        '钢筋信息和钢筋附属信息族
        If GjInfoTextTag Is Nothing OrElse Not GjInfoTextTag.IsValidObject Then
            ' Loads the tag family; if it has no symbols it is deleted and loaded once more, and
            ' an empty list after that makes the index below throw.
            Dim GjInfofamily = RevitLibIxreVik.CreateDetailElement.GetFamily(doc, "柱大样钢筋信息")
            Dim ListGjInfoTypes = RevitVersionClass.GetFamilySymbols(GjInfofamily)
            If ListGjInfoTypes.Count = 0 Then
                doc.Delete(GjInfofamily.Id)
                GjInfofamily = RevitLibIxreVik.CreateDetailElement.GetFamily(doc, "柱大样钢筋信息")
                ListGjInfoTypes = RevitVersionClass.GetFamilySymbols(GjInfofamily)
            End If
            GjInfoTextTag = ListGjInfoTypes(0)
            ' A symbol must be active before Revit can place instances of it, so inactive symbols
            ' are activated here.
            If Not GjInfoTextTag.IsActive Then
                GjInfoTextTag.Activate()
            End If
        End If
        If GjInfoTextTagSubAttach Is Nothing OrElse Not GjInfoTextTagSubAttach.IsValidObject Then
            ' The summary tag family is resolved the same way, with one reload when it has no
            ' symbols.
            Dim GjInfoSubAttachfamily = RevitLibIxreVik.CreateDetailElement.GetFamily(doc, "柱大样集中标注")
            Dim ListGjInfoSubAttachTypes = RevitVersionClass.GetFamilySymbols(GjInfoSubAttachfamily)
            If ListGjInfoSubAttachTypes.Count = 0 Then
                doc.Delete(GjInfoSubAttachfamily.Id)
                GjInfoSubAttachfamily = RevitLibIxreVik.CreateDetailElement.GetFamily(doc, "柱大样集中标注")
                ListGjInfoSubAttachTypes = RevitVersionClass.GetFamilySymbols(GjInfoSubAttachfamily)
            End If
            GjInfoTextTagSubAttach = ListGjInfoSubAttachTypes(0)
            If Not GjInfoTextTagSubAttach.IsActive Then
                GjInfoTextTagSubAttach.Activate()
            End If
        End If
        '进度条增加
        valuePerTime = (100 / SelectListObj.Count).ToString("F2")

        progressManage.StartProgress("正在生成构件")
        '循环创建构件的截面
        Dim indexer As Integer = 1
        ' Per item: draw the section, dimension it, tag it, record table coordinates, then advance
        ' the insertion point.
        For Each pole In SelectListObj

            Dim typeele = doc.GetElement(pole.typeId)

            '进度条提示
            CurrentValue += valuePerTime
            Dim jmobj = pole.jmObj

            Dim dqxArray = pole.dqxObjs
            Dim orderCjDic = pole.orderCjDic
            Dim hoopDic = pole.hoopDic
            Dim listDraLine = New List(Of Line)
            '画截面和插筋
            Dim planeclasss = DrawPoleBmp(doc, app, typeele, jmobj, dqxArray, orderCjDic, hoopDic, fillType, PlaneType, textType,
                   pole.Col, StartPtx, isCheck, listDraLine, maxAddWidth)
            '通过判断类型设置tag高度和偏移量 ，矩形不偏移，L型则直接根据输入的偏移量偏移
            Dim maxX = jmobj.DblMbr.XMax / 304.8
            Dim minX = jmobj.DblMbr.XMin / 304.8
            Dim maxY = jmobj.DblMbr.YMax / 304.8
            Dim minY = jmobj.DblMbr.YMin / 304.8
            Dim Xoffset = 0.0
            Dim jmXz As String = "矩形"
            ' Only a section kind of "L形" shifts the dimension lines left, by half of maxAddWidth
            ' converted to feet.
            If pole.Col.Contains("JMXZ") Then
                jmXz = pole.Col.Item("JMXZ").ToString
                If jmXz = "L形" Then '如果是L形 则在X坐标上偏移一个长度
                    Xoffset = -maxAddWidth / 2 / 304.8
                End If
            End If
            '如果是靠近边缘的，则让偏移这点
            Dim oneOffsetPoint As New XYZ
            ' These edge tests repeat the ones in the drawing overload, so the right-hand
            ' dimension line moves with the section; when both tests hold, the second one wins.
            If minX < -3.7729658792650915 Then
                oneOffsetPoint = New XYZ(-3.2808398950131235 - minX, 0, 0)
            End If
            If maxX + maxX / 4 > 3.7729658792650915 Then
                oneOffsetPoint = New XYZ(maxX + maxX / 4 - 2.952755905511811, 0, 0) * -1
            End If
            Dim linetag = Line.CreateBound(New XYZ(maxX + Xoffset, maxY, 0) + StartPtx + oneOffsetPoint + New XYZ(0.9842519685039369, 0, 0), New XYZ(maxX + Xoffset, minY, 0) + StartPtx + oneOffsetPoint + New XYZ(0.9842519685039369, 0, 0))
            Dim rightline = Line.CreateBound(New XYZ(maxX + Xoffset, minY, 0) + StartPtx + New XYZ(0, -0.9842519685039369, 0), New XYZ(minX + Xoffset, minY, 0) + StartPtx + New XYZ(0, -0.9842519685039369, 0))
            GetNormalLine(listDraLine, rightline, linetag, dimenType, jmXz)
            '获取一个点击拉框的最大边界的点
            Dim isOneOffsetPoint As Boolean = False

            Dim jjvalue As String = ""
            ' isOneOffsetPoint becomes True only when the item's type is found and its section
            ' kind is "矩形"; otherwise it stays False.
            JudgeIsRectangle(typeele.Id, app, isOneOffsetPoint, pole.lvlId)
            Dim ishaveBh As Boolean = False
            ' Rectangular sections get edge rebar tags before the summary tag; the tags run first
            ' because they fill jjvalue and ishaveBh, which DrawFocusTag reads.
            If isCheck = False And isOneOffsetPoint = True Then
                DrawTagAttribute(listDraLine, GjInfoTextTag, pole.orderCjDic, ishaveBh, jjvalue)
                DrawFocusTag(listDraLine, GjInfoTextTagSubAttach, pole, jjvalue, ishaveBh, isOneOffsetPoint)
            ElseIf isCheck = False And isOneOffsetPoint = False Then
                DrawFocusTag(listDraLine, GjInfoTextTagSubAttach, pole, jjvalue, ishaveBh, isOneOffsetPoint)
            End If


            '封装到表格参数中
            If indexer <= RowCount Then 'RowCount是可见的之前按照行数的X的列坐标
                '设置列坐标X
                If Not listX.Contains(StartPtx.X + 19.68503937007874 * numrevit) Then
                    listX.Add(StartPtx.X + 15.091863517060366 * numrevit)
                End If
            End If
            ' Each item moves the next insertion point 26.247 × 0.25 ≈ 6.562 feet right.
            StartPtx = New XYZ(StartPtx.X + 26.246719160104988 * numrevit, StartPtx.Y, StartPtx.Z)
            '设置行坐标Y
            If indexer Mod RowCount = 0 Then
                listY.Add(StartPtx.Y - maxAddHeight / 304.8 * numrevit)
                StartPtx = New XYZ(pickPointXyz.X, StartPtx.Y - (maxAddHeight + maxAddHeight / 2) / 304.8 * numrevit, StartPtx.Z)
            End If
            ' A last row that is only partly filled still gets its closing row line; a full last
            ' row already got one above.
            If SelectListObj.Count = indexer AndAlso indexer Mod RowCount <> 0 Then
                listY.Add(StartPtx.Y - maxAddHeight / 304.8 * numrevit)
            End If
            indexer += 1
        Next

        ' Without isCheck the table is skipped, so only the details and their tags remain.
        If Not isCheck Then
            Return

        End If
        DrawPoleTable(listX, listY, numrevit, maxAddHeight, textTableType, SelectListObj, RowCount, textType)


    End Sub
    '创建平法大样轴网
    Private Shared Function CreateGrid(origin As UV, offset As Double, angle As Double, shift As Double, ParamArray segments As Double()) As FillGrid
        Dim ret As FillGrid = New FillGrid()
        ret.Origin = origin
        ret.Offset = offset
        ret.Angle = angle
        ret.Shift = shift
        Dim listSegments As List(Of Double) = New List(Of Double)
        For Each segment In segments
            listSegments.Add(segment)
        Next

        ret.SetSegments(listSegments)
        Return ret
    End Function
    '绘制平法大样表格 
    Private Shared Sub DrawPoleTable(ByVal listX As List(Of Double), listY As List(Of Double), newscale As Double, maxAddHeight As Double, textTableType As TextNoteType, selectListObj As List(Of PoleBmpDataClass), rowCount As Integer, textType As TextNoteType)
        For Each newX In listX
            '开始绘制竖线  确认竖线的始末点，只在y方向上设置（仿宋3.5)+5(4)
            Dim startPt = New XYZ(newX, listY(0), 0)
            Dim endPt = New XYZ(newX, listY(listY.Count - 1), 0)
            Dim myLine = Line.CreateBound(startPt, endPt)
            doc.Create.NewDetailCurve(doc.ActiveView, myLine)
        Next
        '开始绘制横线
        For i = 0 To listY.Count - 1
            Dim newY = listY(i)
            Dim firstX = listX(0)
            Dim endX = listX(listX.Count - 1)
            Dim startPt = New XYZ(firstX, newY, 0)
            Dim endPt = New XYZ(endX, newY, 0)
            Dim valuesize = 3.2808398950131235 * newscale '仿宋3.5
            Dim valuesizeGjin = 0.5905511811023622 * newscale '仿宋1 190908
            Dim myLine = Line.CreateBound(startPt, endPt)
            doc.Create.NewDetailCurve(doc.ActiveView, myLine)
            '写表头字体
            If i = 0 Then
                Continue For
            End If
            Dim filleey As XYZ
            filleey = New XYZ(firstX + valuesize, newY + maxAddHeight / 304.8 * newscale, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textTableType, filleey, XYZ.BasisX, XYZ.BasisY, "截面".Length * 0.7, TextAlignFlags.TEF_ALIGN_CENTER, "截面")

            newY += valuesize
            filleey = New XYZ(firstX + valuesize, newY - valuesizeGjin, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textTableType, filleey, XYZ.BasisX, XYZ.BasisY, "箍筋/拉筋".Length * 0.7, TextAlignFlags.TEF_ALIGN_CENTER, "箍筋/拉筋")
            startPt = New XYZ(firstX, newY, 0)
            endPt = New XYZ(endX, newY, 0)
            doc.Create.NewDetailCurve(doc.ActiveView, Line.CreateBound(startPt, endPt))

            newY += valuesize
            filleey = New XYZ(firstX + valuesize, newY - valuesizeGjin, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textTableType, filleey, XYZ.BasisX, XYZ.BasisY, "纵筋".Length * 0.7, TextAlignFlags.TEF_ALIGN_CENTER, "纵筋")
            startPt = New XYZ(firstX, newY, 0)
            endPt = New XYZ(endX, newY, 0)
            doc.Create.NewDetailCurve(doc.ActiveView, Line.CreateBound(startPt, endPt))

            newY += valuesize
            filleey = New XYZ(firstX + valuesize, newY - valuesizeGjin, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textTableType, filleey, XYZ.BasisX, XYZ.BasisY, "标高".Length * 0.7, TextAlignFlags.TEF_ALIGN_CENTER, "标高")
            startPt = New XYZ(firstX, newY, 0)
            endPt = New XYZ(endX, newY, 0)
            doc.Create.NewDetailCurve(doc.ActiveView, Line.CreateBound(startPt, endPt))

            newY += valuesize
            filleey = New XYZ(firstX + valuesize, newY - valuesizeGjin, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textTableType, filleey, XYZ.BasisX, XYZ.BasisY, "编号".Length * 0.7, TextAlignFlags.TEF_ALIGN_CENTER, "编号")
            startPt = New XYZ(firstX, newY, 0)
            endPt = New XYZ(endX, newY, 0)
            doc.Create.NewDetailCurve(doc.ActiveView, Line.CreateBound(startPt, endPt))

        Next
        '获取点值
        For pointIndexer = 0 To selectListObj.Count - 1
            Dim valuesize = 3.2808398950131235 * newscale
            Dim valuesizeGjin = 0.5905511811023622 * newscale
            Dim valuesize13 = 13.123359580052494 * newscale
            Dim y = pointIndexer Mod rowCount
            Dim x = (pointIndexer - y) \ rowCount
            Dim newX = listX(y + 1)
            Dim newY = listY(x + 1)

            newY += valuesize

            Dim pobj = selectListObj(pointIndexer)
            Dim filleey = New XYZ(newX + valuesize13, newY - valuesizeGjin, 0)
            ' Values are stacked upward in the same order as the header labels, 3.281 × 0.25 feet
            ' apart, and 13.123 × 0.25 ≈ 3.281 feet right of the column line.
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textType, filleey, XYZ.BasisX, XYZ.BasisY, pobj.HoopValue.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, pobj.HoopValue)

            newY += valuesize
            filleey = New XYZ(newX + valuesize13, newY - valuesizeGjin, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textType, filleey, XYZ.BasisX, XYZ.BasisY, pobj.CjValue.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, pobj.CjValue)


            '填充标高信息
            Dim listFloor As New List(Of ElementId)
            '获取所有标高定义：
            Dim floorstring As String = ""
            Dim listfloorDefinition As New List(Of FloorDefinition)
            listfloorDefinition = RevitDBOClass.GetRevitFloor(doc)
            Dim lvl = TryCast(doc.GetElement(pobj.lvlId), Level)

            ' The last floor definition is skipped because its range needs the next one; floors
            ' without a number are also skipped, and an unmatched level leaves the text empty.
            For i = 0 To listfloorDefinition.Count - 2
                If lvl.Id = listfloorDefinition(i).mElementId Then
                    Dim floorid = listfloorDefinition(i)
                    If IsNothing(floorid.Number) = True Or floorid.Number = "" Then
                        Continue For
                    End If
                    Dim floor2 = listfloorDefinition(i + 1)
                    ' The range reads as the level elevation, a full-width tilde, then the next
                    ' elevation, each with three decimals, e.g. 3.000～6.000.
                    Dim floorcengvalue As String = Format(floorid.mElevation, "#0.000") & "～" & Format(floor2.mElevation, "#0.000")
                    floorstring = floorcengvalue
                End If
            Next
            newY += valuesize
            filleey = New XYZ(newX + valuesize13, newY - valuesizeGjin, 0)
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textType, filleey, XYZ.BasisX, XYZ.BasisY, pobj.HoopValue.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, floorstring)
            '填充编号
            newY += valuesize
            filleey = New XYZ(newX + valuesize13, newY - valuesizeGjin, 0)
            Dim poleele = doc.GetElement(pobj.typeId)
            '获取名称
            Dim polename As String = ""
            ' The type mark parameter is used as the label; if it is empty or absent, the type
            ' name is used instead.
            For Each p As Parameter In poleele.Parameters
                If p.Definition.Name = "类型标记" Then
                    polename = p.AsString
                    Exit For
                End If
            Next
            If polename = "" Then
                polename = poleele.Name
            End If
            RevitVersionClass.NewTextNote(doc, doc.ActiveView, textTableType, filleey, XYZ.BasisX, XYZ.BasisY, polename.Length * 0.005, TextAlignFlags.TEF_ALIGN_CENTER, polename)

        Next

    End Sub
    '设置标注文字样式
    Public Shared Sub SetTagTextStyle(ByRef textType As TextNoteType, ByRef textTableType As TextNoteType,
                               textTypeList As List(Of Element))
        ' Without Exit For, the last type with each name wins when names repeat.
        For Each textTypeEle In textTypeList
            If textTypeEle.Name = "柱平法大样文字" Then
                textType = textTypeEle
            End If
            If textTypeEle.Name = "柱大样表头文字" Then
                textTableType = textTypeEle
            End If
        Next
        Dim fonts = New InstalledFontCollection()
        Dim myFontFamilies = fonts.Families
        ' Missing styles are duplicated from the first text type, so none are made when the
        ' document has no text types.
        If (IsNothing(textType) OrElse IsNothing(textTableType)) AndAlso textTypeList.Count > 0 Then
            ' The size string is 2.5 × 1.4, which gives "3.5".
            Dim textsize = (2.5 * 1.4).ToString

            If textType Is Nothing Then
                textType = CType(textTypeList.Item(0), TextNoteType).Duplicate("柱平法大样文字")
                Call PlanDrawPublicClass.SetCharacter(textsize, 1, "RomanS_cx", "0.7", 0.000984251968503937, 0, textType)
            End If


            If IsNothing(textTableType) Then
                textTableType = CType(textTypeList.Item(0), TextNoteType).Duplicate("柱大样表头文字")

                Call PlanDrawPublicClass.SetCharacter(textsize, 1, "仿宋_cx", "0.7", 0.000984251968503937, 0, textTableType)
            End If
        End If
    End Sub
    '设置标注尺寸样式
    Public Shared Sub SetTagStyle(ByRef dimenType As DimensionType, dimenTypeList As List(Of Element))
        ' Tick types: the loop stops at the 2 millimetre one, so the 3 millimetre one is found
        ' only if it comes first; it is needed only when the 2 millimetre one is missing.
        For Each t In dimenTypeList
            If t.Name = "柱大样尺寸标注" Then
                dimenType = t
                Exit For
            End If
        Next
        Dim attachList = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements()
        Dim AttachType As ElementType = Nothing
        Dim AttachType2 As ElementType = Nothing
        For Each c As Element In attachList
            If c.Name = "对角线 2mm" Then
                AttachType2 = c
                Exit For
            End If
            If c.Name = "对角线 3mm" Then
                AttachType = c
            End If
        Next
        ' A missing 2 millimetre tick is made by duplicating the 3 millimetre one and changing its
        ' size parameter.
        If IsNothing(AttachType2) AndAlso Not IsNothing(AttachType) AndAlso attachList.Count > 0 Then
            AttachType2 = AttachType.Duplicate("对角线 2mm")
            For Each para As Parameter In AttachType2.Parameters
                If para.Definition.Name = "记号尺寸" Then
                    para.Set(0.006561679790026247)
                    Exit For
                End If
            Next

        End If
        ' A new dimension type is duplicated from the first linear style that has a tick
        ' parameter, and its tick is set to the 2 millimetre mark.
        If IsNothing(dimenType) AndAlso dimenTypeList.Count > 0 Then
            For k = 0 To dimenTypeList.Count - 1
                '获取标注尺寸样式中的第一个对角线标注的
                Dim dimeninty As DimensionType = dimenTypeList(k)
                If dimeninty.FamilyName <> "线性尺寸标注样式" Then
                    Continue For
                End If
                If dimeninty.GetParameters("记号").Count = 0 Then
                    Continue For
                End If
                dimenType = CType(dimenTypeList(k), DimensionType).Duplicate("柱大样尺寸标注")
                Exit For

            Next
            For Each para As Parameter In dimenType.Parameters
                If para.Definition.Name = "记号" Then
                    If Not IsNothing(AttachType2) Then
                        para.Set(AttachType2.Id)
                    End If
                End If
            Next
        End If
#Disable Warning BC42016
        ' These settings run even when the style already existed, so any manual edits to it are
        ' reset on each run; they need dimenType to have been found or made above.
        dimenType.GetParameters("文字字体")(0).Set("RomanS")
#Enable Warning BC42016
        dimenType.GetParameters("颜色")(0).Set(0)
        dimenType.GetParameters("文字大小")(0).Set(0.00984251968503937)
        dimenType.GetParameters("文字背景")(0).Set(1)
        dimenType.GetParameters("文字偏移")(0).Set(0.0032808398950131233)
        dimenType.GetParameters("尺寸界线控制点")(0).Set(1)
        dimenType.GetParameters("尺寸界线长度")(0).SetValueString("6")
        dimenType.GetParameters("尺寸界线延伸")(0).SetValueString("1")
        dimenType.GetParameters("尺寸标注线延长")(0).SetValueString("0")
        ' The width factor parameter has two possible names, and whichever one exists is set.
        If Not IsNothing(dimenType.LookupParameter("宽度系数")) Then
            dimenType.GetParameters("宽度系数")(0).SetValueString("0.7")
        ElseIf Not IsNothing(dimenType.LookupParameter("宽度因子")) Then
            dimenType.GetParameters("宽度因子")(0).SetValueString("0.7")
        End If
    End Sub
    '返回一个值，让后续的标注图元设置成焦点标注元素
    Private Shared Sub JudgeIsRectangle(id As ElementId, app As Autodesk.Revit.ApplicationServices.Application, ByRef isRecangle As Boolean, lvid As ElementId)
        Dim listDefinition = RevitDBOClass.GetRevitFloor(doc)
        '遍历所有的柱定义，找到这个有这个id就返回这个柱的类型是否为矩形
        Dim listJsonKey As New List(Of String) From {
            "框架柱",
            "墙柱"
        }
        Dim lvl = TryCast(doc.GetElement(lvid), Level)
        ' Frame and wall rebar data are searched in that order, and the first matching type id
        ' decides the result.
        For Each key In listJsonKey
            Dim dicRebarData = PlanDrawPublicClass.GetFloorClassRabarData(doc, app, lvl, key)
            For Each kvp In dicRebarData
                If id = kvp.Key Then
                    Dim mcol = kvp.Value
                    If mcol("JMXZ") <> "矩形" Then
                        isRecangle = False
                        Return
                    Else
                        isRecangle = True
                        Return
                    End If
                End If
            Next
        Next
    End Sub
    '获取aline与右侧的  ，，，这里需要判断的只是aline与 保护层是否照配
    Private Shared Sub GetNormalLine(GeometryLine As List(Of Line), aLine As Line, right As Line, dimenType As DimensionType, JMXZ As String)
        Dim aLineDir = aLine.Direction.Normalize()
        Dim GeometryNormal As New List(Of Line)
        For i = 0 To GeometryLine.Count - 1
            Dim curDir = GeometryLine(i).Direction.Normalize()
            Dim test = (curDir.X * aLineDir.X + curDir.Y * aLineDir.Y + curDir.Z * aLineDir.Z)
            Dim curveLine As Curve = GeometryLine(i)
            ' Edges pointing toward −X are reversed, so every drawn edge runs left to right or
            ' straight up or down.
            If curDir.X < 0 Then
                curveLine = Line.CreateBound(GeometryLine(i).GetEndPoint(1), GeometryLine(i).GetEndPoint(0))
            End If
            GeometryNormal.Add(curveLine)
        Next
        '绘制线方便测试
        Dim listDeTail As New List(Of DetailCurve)
        For i = 0 To GeometryNormal.Count - 1
            Dim retDetail = doc.Create.NewDetailCurve(doc.ActiveView, GeometryNormal(i))
            Dim refss = retDetail.GeometryCurve.GetEndPointReference(0)
            listDeTail.Add(retDetail)
        Next
        Dim downReff = New ReferenceArray
        Dim rightReff = New ReferenceArray
        ' Only rectangular sections collect references, so other shapes get drawn edges but no
        ' dimensions.
        If JMXZ = "矩形" Then
            Call GetTheDownAndRight(downReff, rightReff, listDeTail)
        End If

        ' A dimension needs at least two references, so each side is dimensioned only with two or
        ' more edges.
        If downReff.Size > 1 Then
            Dim dimension1 = doc.Create.NewDimension(doc.ActiveView, aLine, downReff)
            ' The leader parameter is turned off on each new dimension before its type is changed.
            dimension1.GetParameters("引线")(0).Set(0)
            If Not dimenType Is Nothing Then
                dimension1.ChangeTypeId(dimenType.Id)
            End If
        End If
        If rightReff.Size > 1 Then
            Dim rightdimension1 = doc.Create.NewDimension(doc.ActiveView, right, rightReff)
            rightdimension1.GetParameters("引线")(0).Set(0)
            If Not dimenType Is Nothing Then
                rightdimension1.ChangeTypeId(dimenType.Id)
            End If
        End If

    End Sub

    '获取下侧边线和右侧边线
    Private Shared Sub GetTheDownAndRight(ByRef downReff As ReferenceArray, ByRef rightReff As ReferenceArray, listDeTail As List(Of DetailCurve))
        Dim upDir = New XYZ(0, 1, 0) '向上的
        For Each detail In listDeTail
            Dim detailLine = CType(detail.GeometryCurve, Line)
            Dim lineDir = detailLine.Direction.Normalize
            Dim test = (upDir.X * lineDir.X + upDir.Y * lineDir.Y + upDir.Z * lineDir.Z)

            If Math.Abs(test) - 0 < 0.01 Then
                rightReff.Append(detail.GeometryCurve.Reference)
            Else
                downReff.Append(detail.GeometryCurve.Reference)
            End If
        Next
    End Sub
    '绘制tag参数
    Private Shared Sub DrawTagAttribute(geometryLine As List(Of Line), ColGjInfo As FamilySymbol, orderCjDic As Dictionary(Of Integer, RebarEngine.CJinfo), ByRef isHaveBh As Boolean, ByRef jjValue As String)
        Dim topY As Double = Double.MinValue
        Dim bottomX As Double = Double.MaxValue
        Dim linetop As Line = Nothing
        Dim lineBot As Line = Nothing
        Dim gjvalue As String = ""
        Dim jjgjVal As String = ""
        Dim gjinfovalue As String = ""
        ' Fills jjValue and the two tag strings from the ordered bars; isHaveBh is True when
        ' either tag string is not empty.
        PlanDrawPublicClass.GetPoleGjInfo(orderCjDic, jjValue, gjvalue, jjgjVal, gjinfovalue)
        If gjvalue <> "" Or jjgjVal <> "" Then
            isHaveBh = True
        End If
        For Each line1 In geometryLine
            ' Endpoint sums stand in for midpoints: the top edge has the largest Y sum and the
            ' left edge the smallest X sum.
            If line1.GetEndPoint(0).Y + line1.GetEndPoint(1).Y > topY Then
                topY = line1.GetEndPoint(0).Y + line1.GetEndPoint(1).Y
                linetop = line1
            End If
            If line1.GetEndPoint(0).X + line1.GetEndPoint(1).X < bottomX Then
                bottomX = line1.GetEndPoint(0).X + line1.GetEndPoint(1).X
                lineBot = line1
            End If
        Next
        '放置标注属性tag
        Dim pt1 = New XYZ((linetop.GetEndPoint(1).X + linetop.GetEndPoint(0).X) / 2, (linetop.GetEndPoint(1).Y + linetop.GetEndPoint(0).Y) / 2, 0)
        Dim gjInfoTag = doc.Create.NewFamilyInstance(pt1, ColGjInfo, doc.ActiveView)
        gjInfoTag.GetParameters("钢筋信息")(0).Set(gjvalue)
        Dim ptbot = New XYZ((lineBot.GetEndPoint(1).X + lineBot.GetEndPoint(0).X) / 2, (lineBot.GetEndPoint(1).Y + lineBot.GetEndPoint(0).Y) / 2, 0)
        Dim gjInfoTag2 = doc.Create.NewFamilyInstance(ptbot, ColGjInfo, doc.ActiveView)
        gjInfoTag2.GetParameters("钢筋信息")(0).Set(jjgjVal)
        ' The rotation axis is a vertical line through the tag point, so the tag turns in place by
        ' a quarter turn.
        Dim axislinerotate = Line.CreateBound(ptbot, ptbot + XYZ.BasisZ * 1)
        ElementTransformUtils.RotateElement(doc, gjInfoTag2.Id, axislinerotate, Math.PI / 2)
    End Sub
    '绘制集中标注
    Private Shared Sub DrawFocusTag(geometryLine As List(Of Line), colJzInfo As FamilySymbol, poleObj As PoleBmpDataClass, jjvalue As String, isHaveBh As Boolean, isRecangle As Boolean)
        Dim topY As Double = Double.MinValue
        Dim linetop As Line = Nothing
        For Each line1 In geometryLine
            If line1.GetEndPoint(0).Y + line1.GetEndPoint(1).Y > topY Then
                topY = line1.GetEndPoint(0).Y + line1.GetEndPoint(1).Y
                linetop = line1
            End If
        Next
        Dim Elevation As Double = 0.0
        ' Legend and drafting views have no associated level, so their elevation stays 0.
        If doc.ActiveView.ViewType <> ViewType.Legend And doc.ActiveView.ViewType <> ViewType.DraftingView Then
            Elevation = doc.ActiveView.GenLevel.Elevation
        End If
        Dim startPtBot = New XYZ()
        startPtBot = New XYZ(linetop.GetEndPoint(0).X - 0.16404199475065617, (linetop.GetEndPoint(1).Y + linetop.GetEndPoint(0).Y) / 2, Elevation)
        Dim EndPtBot = New XYZ(startPtBot.X, startPtBot.Y + 1.9685039370078738, Elevation)
        Dim axislineBot = Line.CreateBound(startPtBot, EndPtBot)
        Dim gjInfoTag2 = doc.Create.NewFamilyInstance(axislineBot, colJzInfo, doc.ActiveView)
        Dim poleEle = doc.GetElement(poleObj.typeId)
        Dim poleName As String = ""
        Dim poleCscValue As String = ""
        ' The size text "b x h" is filled only for rectangular sections; other shapes leave it
        ' empty.
        If isRecangle Then
            Dim bValue = poleEle.GetParameters("b")(0).AsValueString
            Dim hValue = poleEle.GetParameters("h")(0).AsValueString
            poleCscValue = bValue & "x" & hValue
        End If
        For Each p As Parameter In poleEle.Parameters
            If p.Definition.Name = "类型标记" Then
                poleName = p.AsString
                Exit For
            End If
        Next
        If poleName = "" Then
            poleName = poleEle.Name
        End If
        gjInfoTag2.GetParameters("尺寸")(0).Set(poleCscValue)
        ' VB evaluates And before Or: the full bar text is written when (no corner value and no
        ' tag info) or the section is not rectangular.
        If jjvalue = "" And isHaveBh = False Or isRecangle = False Then
            gjInfoTag2.GetParameters("全部纵筋")(0).Set(poleObj.CjValue)
        Else
            gjInfoTag2.GetParameters("全部纵筋")(0).Set("")
        End If
        ' The corner bar text is written when tag info exists or the section is rectangular;
        ' otherwise it is cleared.
        If isHaveBh = True Or isRecangle = True Then
            gjInfoTag2.GetParameters("角筋")(0).Set(jjvalue)
        Else
            gjInfoTag2.GetParameters("角筋")(0).Set("")
        End If

        gjInfoTag2.GetParameters("箍筋")(0).Set(poleObj.HoopValue)
        gjInfoTag2.GetParameters("名称")(0).Set(poleName)
    End Sub

    '绘制平法大样
    Private Shared Function DrawPoleBmp(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, hostEle As Element, jmObj As GraphicsBlock, dqxObjs As GraphicsBlock(), orderCjDic As Dictionary(Of Integer, RebarEngine.CJinfo), hoopDic As Dictionary(Of Integer, List(Of RebarEngine.HoopRebarInfo)), cjFilledType As Autodesk.Revit.DB.FilledRegionType, jmFilledType As Autodesk.Revit.DB.FilledRegionType, textType As TextNoteType, hostPro As Collection, pointXyz As XYZ, isCheck As Boolean, ByRef GeometryLine As List(Of Line), maxAddWidth As Double) As FilledRegion
        '转化为revit点
        Dim maxX = jmObj.DblMbr.XMax / 304.8
        Dim minX = jmObj.DblMbr.XMin / 304.8
        Dim maxY = jmObj.DblMbr.YMax / 304.8
        Dim minY = jmObj.DblMbr.YMin / 304.8
        Dim lineObjs = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(jmObj)
        Dim jmXz As String = "矩形"
        If hostPro.Contains("JMXZ") Then
            jmXz = hostPro.Item("JMXZ").ToString
        End If
        Dim offsetValue = New XYZ()
        ' Round sections are shifted by half their extents, right and down, so the drawing starts
        ' at the pick point instead of centring on it.
        If jmXz = "圆形" Then
            offsetValue = New XYZ((Math.Abs(maxX) + Math.Abs(minX)) / 2, -(Math.Abs(maxY) + Math.Abs(minY)) / 2, 0)
        End If
        '如果有左侧边缘的缺口
        If minX < -3.7729658792650915 Then
            offsetValue = New XYZ(-3.2808398950131235 - minX, 0, 0)
        End If
        ' Example: maxX 3.2 feet gives 3.2 + 0.8 = 4.0 > 3.773, so the section shifts left by 4.0
        ' − 2.953 ≈ 1.047 feet.
        If maxX + maxX / 4 > 3.7729658792650915 Then
            offsetValue = New XYZ(maxX + maxX / 4 - 2.952755905511811, 0, 0) * -1
        End If

        Dim newPointXYZ = pointXyz + offsetValue
        ' Draws the filled section and adds its edges to GeometryLine, which the caller later uses
        ' for dimensions and tags.
        Dim ret = PlanDrawPublicClass.DrawJmObj(doc, lineObjs, newPointXYZ, jmFilledType, GeometryLine, jmXz)

        Dim listCurveCj As New List(Of Curve)
        Dim dicRebarCount As New Dictionary(Of String, Integer)
        Dim offsetX As Double = 0
        If jmXz = "L形" Then
            '根据宽度，判断X方向缩进多少
            offsetX = -maxAddWidth / 2
        End If
        '计算出尺寸点
        Dim maxx1 = jmObj.DblMbr.XMax
        Dim minx1 = jmObj.DblMbr.XMin
        Dim maxy1 = jmObj.DblMbr.YMax
        Dim miny1 = jmObj.DblMbr.YMin
        ' Bar and hoop points are in millimetres from the section origin, so they are converted to
        ' feet and moved by the same insertion point as the section.
        Dim valuepribt = New XYZ(maxx1 + offsetX, maxy1, 0) / 304.8 + newPointXYZ
        For Each crj In orderCjDic
            Dim key = crj.Value.cjCaption.info
            ' Counts bars per caption, e.g. three bars with the same caption give a count of 3.
            If dicRebarCount.ContainsKey(key) Then
                dicRebarCount(key) += 1
            Else
                dicRebarCount.Add(crj.Value.cjCaption.info, 1)
            End If
            Dim point1 = crj.Value.oPt
            ' Coordinates are rounded to three decimals, away from zero, in millimetres before
            ' conversion, and L sections also get the same X indent as the hoops.
            Dim ptxyz = New XYZ(Math.Round(point1.X + offsetX, 3, MidpointRounding.AwayFromZero) / 304.8, Math.Round(point1.Y, 3, MidpointRounding.AwayFromZero) / 304.8, 0) + newPointXYZ
            Dim gjRecLoop As New CurveLoop
            ' Each bar dot is a closed circle of radius 0.0262 feet made from two half arcs.
            gjRecLoop.Append(Arc.Create(ptxyz, 0.026246719160104987, 0, Math.PI, XYZ.BasisX, XYZ.BasisY))
            gjRecLoop.Append(Arc.Create(ptxyz, 0.026246719160104987, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY))
            Dim LstGjRecLoop = New List(Of CurveLoop) From {
                    gjRecLoop
                }

            ' A bar whose filled region cannot be created is skipped, and the remaining bars are
            ' still drawn.
            Try
                Dim retCol = FilledRegion.Create(doc, cjFilledType.Id, doc.ActiveView.Id, LstGjRecLoop)

            Catch ex As Exception

            End Try
        Next
        Dim myoverride = New OverrideGraphicSettings
        myoverride.SetProjectionLineColor(New Color(255, 0, 128))
        '绘制箍筋   获取所有的箍筋
        Dim hoopset As New HashSet(Of String)
        For Each hoop In hoopDic
            Dim huojiarebarInfoValue = 0
            Dim huojiarebarInfoCount = hoop.Value.Count
            For Each type1 In hoop.Value
                Dim cjxhArray = type1.cjxh.TrimEnd(",").Split(",")
                Dim cjxhCount = cjxhArray.Count
                If cjxhCount = 2 Then
                    huojiarebarInfoValue += 1
                End If
            Next
            For Each type2 In hoop.Value
                '获取type的jjxh
                Dim htnotpickup As Boolean = False
                ' A hoop that lists exactly two bars after the trailing comma is removed is
                ' handled separately, and its drawing direction is found first.
                Dim cjxhArray = type2.cjxh.TrimEnd(",").Split(",")
                Dim cjxhCount = cjxhArray.Count
                If cjxhCount = 2 Then
                    htnotpickup = True
                End If
                If hoopset.Contains(type2.info) = False Then
                    hoopset.Add(type2.info)
                End If
                Dim linobjs = RevitCXConversionLib.TransformGraphy.TransformAreaobjToLineObj(type2.obj)
                Dim dirint As Integer = 0
                If htnotpickup = True Then
                    PlanDrawPublicClass.JudgeDirection(linobjs, dirint)
                End If
                ' Each hoop's lines and arcs are drawn relative to the same insertion point and
                ' indent as the bars, colored by the projection line override.
                PlanDrawPublicClass.DrawLineAndArc(linobjs, newPointXYZ, isCheck, htnotpickup, dirint, valuepribt, doc, myoverride, offsetX)

            Next

        Next
        Dim gjbz = ""
        If hostPro.Contains("gj") AndAlso hostPro.Contains("JMBJ") AndAlso hostPro.Item("JMBJ") = "否" Then
            gjbz = hostPro.Item("gj")
        Else
            For Each h In hoopset
                gjbz &= h & "+"
            Next
            gjbz = gjbz.TrimEnd("+")
        End If

        Dim valueX = (maxx1 + minx1) / 2
        Dim valuepribt2 = New XYZ(valueX / 304.8, (miny1 - 50) / 304.8, 0) + newPointXYZ '标注点
        Dim caption = hostEle.Name & vbLf & gjbz
        If dicRebarCount.Count > 0 Then
            caption &= vbLf & PlanDrawPublicClass.GetCjValue(dicRebarCount, True)
        End If
        ' Only the section's filled region from DrawJmObj is returned; the bar dots and hoop lines
        ' stay in the document but are not returned.
        Return ret
    End Function




End Class
