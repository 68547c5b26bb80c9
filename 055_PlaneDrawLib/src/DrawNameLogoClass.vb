' Places a drawing-title annotation in plan and section views, and holds helpers for a column and
' wall tagging workflow. Execute loads the title family with GetTitltFamilySymbol, makes sure the
' view has a work plane, takes a point from the user and calls CreateDrawingTitle. The tagging
' path runs ColWallTag, which prepares a dimension type through SetDimensionTypeEle, tags every
' column, finds the two nearest crossing grids for each, and then passes the concrete walls to
' WallTag. CreateDimen and GetXYGrid are standalone helpers. Apart from Execute and CreateDimen,
' these methods open no transaction, so callers must already have one open.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib.CAD图纸库
Imports CxGeometryLib.CurveClass
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RevitCXConversionLib.CoordinateConversion
Imports RevitGeometryLib.GeometryCalculation
Imports RevitLibIxreVik
Imports View = Autodesk.Revit.DB.View


#Region "添加项目"
''' <summary>
''' Manual transaction mode means Revit opens no transaction around Execute; every model change
''' below is wrapped in a Transaction created here.
''' </summary>
<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.NoCommandData)>
Public Class DrawNameLogoClass
    Implements IExternalCommand

#Region "Excecute"
    ''' <summary>
    ''' Shared, so it lives as long as the loaded assembly and its entries carry over from one
    ''' command run to the next.
    ''' </summary>
    Public Shared listGridsout As New Dictionary(Of String, Dimension)

    ''' <summary>
    ''' Runs in this order: check the view type, load the family in its own committed transaction,
    ''' add a sketch plane if needed, then pick a point and place the title in a second transaction.
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim doc = commandData.Application.ActiveUIDocument.Document
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument '定义UIDocument
        ' Only plan and section views are accepted; any other active view cancels the command
        ' before anything is changed.
        If TypeOf doc.ActiveView Is ViewPlan OrElse TypeOf TryCast(doc.ActiveView, ViewSection) Is ViewSection Then
        Else
            MessageBox.Show("当前视图无法添加图纸名称，请先切换到相应图纸视图", "提示")
            Return Result.Cancelled
        End If

        Dim dtSymbol As FamilySymbol = Nothing

        '加载族
        Using tr As Transaction = New Transaction(doc)
            tr.Start("load family")
            dtSymbol = GetTitltFamilySymbol(doc)
            Call tr.Commit()
        End Using

        ' When no title symbol can be obtained, the command ends quietly with Succeeded and no
        ' message.
        If dtSymbol Is Nothing Then Return Result.Succeeded

        Dim mtDrawing As FamilySymbol = dtSymbol
        Try

            ' PickPoint needs a work plane in the view, so when there is none a plane is built
            ' from the view direction and origin and assigned first.
            If Nothing Is doc.ActiveView.SketchPlane Then
                Using ts = New Transaction(doc)
                    ts.Start("new workplane")
                    Dim plane As Plane = RevitLibIxreVik.RevitVersionClass.NewPlane(doc.ActiveView.ViewDirection, doc.ActiveView.Origin)
                    Dim sketchPlane As SketchPlane = Autodesk.Revit.DB.SketchPlane.Create(doc, plane)
                    doc.ActiveView.SketchPlane = sketchPlane
                    ts.Commit()
                End Using
            End If


            ' Pressing Esc during PickPoint makes Revit throw OperationCanceledException, which
            ' the Catch below turns into Result.Failed.
            Dim pt = uidoc.Selection.PickPoint("选取点位，放置图纸名称")
            If pt IsNot Nothing Then
                Using tr As Transaction = New Transaction(doc)
                    tr.Start("放置图纸名称")
                    ' The active view's own name becomes the title text.
                    Dim fmi As FamilyInstance = CreateDrawingTitle(doc, doc.ActiveView, mtDrawing, pt, doc.ActiveView.Name)
                    ' AngleTo gives a value from 0 to π, so angle < π/2 means the view direction
                    ' has a positive Y component. For example, a section looking along +Y gives
                    ' angle 0 and the title is turned; one looking along -Y gives π and it is not.
                    Dim angle = doc.ActiveView.ViewDirection.AngleTo(XYZ.BasisY)
                    ' On Revit versions before 2017, a qualifying section gets its title rotated
                    ' 180° about an axis through the picked point along the view direction.
                    If CInt(doc.Application.VersionNumber) < 2017 AndAlso TypeOf doc.ActiveView Is ViewSection AndAlso angle >= 0 AndAlso angle < Math.PI / 2 Then
                        ElementTransformUtils.RotateElement(doc, fmi.Id, Line.CreateBound(pt, pt + doc.ActiveView.ViewDirection), Math.PI)
                    End If
                    Call tr.Commit()
                End Using
            End If
        Catch ex As Exception
            Return Result.Failed
        End Try

        Return Result.Succeeded
    End Function
#End Region

    ''' <summary>
    ''' Must run inside an open transaction, because it loads a family and may delete one and
    ''' activate a symbol.
    ''' </summary>
    Public Shared Function GetTitltFamilySymbol(doc As Document) As FamilySymbol
        ' Searches the project for a generic-annotation symbol named "图名标记"; when several match,
        ' only the first is used.
        Dim dtSymbol As FamilySymbol = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_GenericAnnotation).OfClass(GetType(FamilySymbol)).FirstOrDefault(Function(f) f.Name.Equals("图名标记"))
        ' The .rfa is looked for under an RFA folder next to this assembly, in a subfolder named
        ' by the running Revit version number.
        Dim plptPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\RFA\" & doc.Application.VersionNumber & "\图名标记.rfa"
        Dim mtfamily2 As Family = Nothing
        '----如果项目不存在族，先加载族'----
        doc.LoadFamily(plptPath, mtfamily2)
        ' Nothing is returned only when there is neither an existing symbol nor a newly loaded
        ' family.
        If dtSymbol Is Nothing AndAlso mtfamily2 Is Nothing Then Return Nothing
        If dtSymbol Is Nothing Then
            Dim symbols = RevitVersionClass.GetFamilySymbols(mtfamily2)
            ' When the loaded family has no symbols, it is deleted and
            ' CreateDetailElement.GetFamily is asked for the family by name instead.
            If symbols.Count = 0 Then
                doc.Delete(mtfamily2.Id)
                mtfamily2 = CreateDetailElement.GetFamily(doc, "图名标记")
                symbols = RevitVersionClass.GetFamilySymbols(mtfamily2)
            End If
            dtSymbol = symbols(0)
        End If
        ' A symbol has to be active before instances of it can be placed.
        If Not dtSymbol.IsActive Then dtSymbol.Activate()
        Return dtSymbol
    End Function

#Region "计算图纸名称放置位置"
    ''' <summary>
    '''     计算图纸标题的放置位置，即所有轴网包络面的左下角点
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetTitlePosition(ByVal doc As Document) As Autodesk.Revit.DB.XYZ
        ' An empty grid set returns Nothing, and callers must handle that.
        Dim gridList = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).ToList()
        If gridList Is Nothing OrElse gridList.Count = 0 Then
            Return Nothing
        End If

        ' Both lines pass through the view origin and have no ends. Project gives each grid end a
        ' Parameter equal to its position along the view's right or up direction, so the extremes
        ' can be compared in view terms rather than model X/Y.
        Dim LineHor = Line.CreateUnbound(doc.ActiveView.Origin, doc.ActiveView.RightDirection)
        Dim LineVer = Line.CreateUnbound(doc.ActiveView.Origin, doc.ActiveView.UpDirection)
        Dim minx As Double = Double.MaxValue, maxx As Double = Double.MinValue, miny As Double = Double.MaxValue
        Dim minhor As IntersectionResult = Nothing, maxhor As IntersectionResult = Nothing, minvt As IntersectionResult = Nothing
        For Each ele As Grid In gridList
            Dim p0 = ele.Curve.GetEndPoint(0), p1 = ele.Curve.GetEndPoint(1)
            minx = Math.Min(Math.Min(p0.X, p1.X), minx)
            maxx = Math.Max(Math.Max(p0.X, p1.X), maxx)
            miny = Math.Min(Math.Min(p0.Y, p1.Y), miny)

            Dim minhr = LineHor.Project(p0), maxhr = LineHor.Project(p1)
            Dim minvtr = LineVer.Project(p0), maxvtr = LineVer.Project(p1)
            Dim evminvt As IntersectionResult = Nothing, evmaxvt As IntersectionResult = Nothing
            ' GetMinMax is chained twice so that both ends of each grid are compared. On the first
            ' grid the Nothing accumulator is simply replaced by the projection.
            minhor = GetMinMax(GetMinMax(minhor, minhr, False), maxhr, False)
            maxhor = GetMinMax(GetMinMax(maxhor, minhr, True), maxhr, True)
            minvt = GetMinMax(GetMinMax(minvt, minvtr, False), maxvtr, False)
        Next

        ' Midpoint, along the view's right direction, between the two outermost projected grid
        ' ends.
        Dim xCenter = (minhor.XYZPoint + maxhor.XYZPoint) / 2
        ' The horizontal line through the lowest projected point and the vertical line through the
        ' midpoint cross below the centre of the grid extents.
        Dim vtLine = Line.CreateUnbound(minvt.XYZPoint, doc.ActiveView.RightDirection)
        Dim hrLine = Line.CreateUnbound(xCenter, doc.ActiveView.UpDirection)
        Dim interArr As IntersectionResultArray = Nothing
        vtLine.Intersect(hrLine, interArr)
        ' 2500 / 304.8 turns 2500 mm into feet (about 8.2 ft), so the result lies 2500 mm below
        ' that crossing, measured along the view's up direction.
        Dim finp = interArr.Item(0).XYZPoint - 2500 / 304.8 * doc.ActiveView.UpDirection
        Return finp
    End Function

    ''' <summary>
    ''' Whichever argument is Nothing is ignored. If both are Nothing, Nothing is returned. Equal
    ''' parameters return inter1 in both modes.
    ''' </summary>
    Private Shared Function GetMinMax(ByVal inter0 As IntersectionResult, ByVal inter1 As IntersectionResult, ByVal isMax As Boolean) As IntersectionResult
        If inter0 Is Nothing Then Return inter1
        If inter1 Is Nothing Then Return inter0
        If isMax Then
            If inter0.Parameter > inter1.Parameter Then
                Return inter0
            End If
            Return inter1
        Else
            If inter0.Parameter < inter1.Parameter Then
                Return inter0
            End If
            Return inter1
        End If
    End Function
#End Region


#Region "放置图纸标题"
    ''' <summary>
    '''     放置图纸标题
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="view"></param>
    ''' <param name="fs"></param>
    ''' <returns>返回放置的图纸标题族实例</returns>
    Public Shared Function CreateDrawingTitle(ByVal doc As Document, ByVal view As View, ByVal fs As FamilySymbol, ByVal pt As XYZ, ByVal titleStr As String, Optional ByVal isLm As Boolean = False) As FamilyInstance
        ' Returns Nothing when fs or pt is Nothing; otherwise it returns the new instance with its
        ' parameters filled in. The caller must hold a transaction.
        Dim fmi As FamilyInstance = Nothing
        '视图比例
        Dim scale = view.GetParameters("视图比例")(0).AsValueString()
        If fs IsNot Nothing AndAlso pt IsNot Nothing Then
            '后一个参数为标题所在的图纸视图
            fmi = doc.Create.NewFamilyInstance(pt, fs, view)
            If fmi IsNot Nothing AndAlso fmi.IsValidObject Then
                If Not isLm Then
                    ' When isLm is False, a hyphen between digits becomes "~". For example, "1-5"
                    ' becomes "1~5", and in "3--2" only the first hyphen matches, giving "3~-2".
                    Dim sle = New Regex("(?<=\d+)-(?=-?\d)")
                    titleStr = sle.Replace(titleStr, "~")
                End If

                ' Each leader line grows with the title length. For example, a 6-character title
                ' gives 6 * 8 / 2 + 10 = 34, which SetValueString reads in the project's display
                ' units.
                Dim cnt = titleStr.Length * 8 / 2 + 10
                fmi.GetParameters("图名注释")(0).Set(titleStr)
                fmi.GetParameters("比例")(0).Set(scale)
                '修改标记线的长度
                fmi.GetParameters("左侧标记线长度")(0).SetValueString(cnt.ToString())
                fmi.GetParameters("右侧标记线长度")(0).SetValueString(cnt.ToString())
            End If
        End If
        Return fmi
    End Function
#End Region

#Region "柱墙标记 CreateTagByGrid"
    ''' <summary>
    ''' 设置柱偏心距标注类型
    ''' </summary>
    Public Shared Sub SetDimensionTypeEle(ByRef DimensionTypeEle As DimensionType, ByVal DimensionTypeList As List(Of Element), ByVal newEle As ElementType, doc As Document)
        ' Does nothing when a type was passed in or the list is empty. Because the type is ByRef,
        ' a newly duplicated "柱偏心距" type goes back to the caller.
        If (DimensionTypeEle Is Nothing) AndAlso (DimensionTypeList.Count > 0) Then
            For Each ele As Element In DimensionTypeList
                ' The first choice is the "箭头 - 2.5mm Arial" type from a linear family. The
                ' fallback is the first "线性尺寸标注样式" type that has a "记号" parameter.
                If ele.Name = "箭头 - 2.5mm Arial" AndAlso CType(ele, DimensionType).FamilyName.Contains("线性") Then
                    DimensionTypeEle = CType(ele, DimensionType).Duplicate("柱偏心距")
                    Exit For
                End If
            Next
            If DimensionTypeEle Is Nothing Then
                For i As Integer = 0 To DimensionTypeList.Count - 1
                    Dim dt = CType(DimensionTypeList.Item(i), DimensionType)
                    If dt.FamilyName = "线性尺寸标注样式" Then
                        If dt.GetParameters("记号").Count = 0 Then Continue For
                        DimensionTypeEle = CType(DimensionTypeList.Item(i), DimensionType).Duplicate("柱偏心距")
                        Exit For
                    End If
                Next
            End If

            For Each para As Autodesk.Revit.DB.Parameter In DimensionTypeEle.Parameters
                If para.Definition.Name = "记号" Then
                    ' "记号" holds the ElementId of the tick-mark type. A copy of it, or newEle when
                    ' supplied, is resized and assigned back.
                    Dim EleType = CType(doc.GetElement(para.AsElementId()), ElementType)

                    Dim eletypeNew As ElementType = Nothing

                    '判读是否主柱下面的夹角度数
                    If newEle Is Nothing Then
                        ' Duplicating with a fixed name fails if "对角线 2mm" already exists. This is
                        ' why ColWallTag looks that type up first and passes it in as newEle.
                        eletypeNew = EleType.Duplicate("对角线 2mm")
                    Else
                        eletypeNew = newEle
                    End If

                    '记号尺寸设置为2mm
                    For Each pp As Autodesk.Revit.DB.Parameter In eletypeNew.Parameters
                        If pp.Definition.Name = "记号尺寸" Then
                            ' The API stores lengths in feet, so 2 / 304.8 means a 2 mm tick.
                            pp.Set(2 / 304.8)
                            Exit For
                        End If
                    Next

                    para.Set(eletypeNew.Id)
                    Exit For
                End If
            Next
            '记号线宽设置为1
            DimensionTypeEle.GetParameters("记号线宽")(0).Set(1)
            '尺寸界线控制点设置为1
            DimensionTypeEle.GetParameters("尺寸界线控制点")(0).Set(1)
            '尺寸界线长度设置为6
            DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("6")
            '尺寸界线延伸设置为1
            DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("1")
            '尺寸标注线延长设置为1
            DimensionTypeEle.GetParameters("尺寸标注线延长")(0).SetValueString("1")
            '文字偏移设置为1
            DimensionTypeEle.GetParameters("文字偏移")(0).SetValueString("1")
            '文字字体另存为RomanS
            DimensionTypeEle.GetParameters("文字字体")(0).Set("RomanS")
            '文字背景另存为透明
            DimensionTypeEle.GetParameters("文字背景")(0).Set(1)
            '粗体另存为窄
            DimensionTypeEle.GetParameters("粗体")(0).Set(1)
            '颜色另存为黑色
            DimensionTypeEle.GetParameters("颜色")(0).Set(0)
            '文字大小设置为2mm
            DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("2")
            '宽度系数设置为0.7
            If DimensionTypeEle.LookupParameter("宽度系数") IsNot Nothing Then
                DimensionTypeEle.GetParameters("宽度系数")(0).SetValueString("0.7")
            Else
                If (DimensionTypeEle.LookupParameter("宽度因子") IsNot Nothing) Then
                    DimensionTypeEle.GetParameters("宽度因子")(0).SetValueString("0.7")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Needs an open transaction on doc, because it creates and deletes tags, duplicates types and
    ''' places wall tags.
    ''' </summary>
    Public Shared Sub ColWallTag(ByVal uidoc As UIDocument, ByVal doc As Document, ByVal m_app As Autodesk.Revit.ApplicationServices.Application, ByVal newview As View)


        Dim listGrid = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_Grids).OfClass(GetType(Grid)).Select(Function(e) e.Id)
        Dim ListDimensionType As List(Of Element) = CType(New FilteredElementCollector(doc).OfClass(GetType(DimensionType)).ToElements(), List(Of Element))
        '生成测坐标的轴
        Dim VtDimentyp As DimensionType = Nothing
        For Each ele As Element In ListDimensionType
            ' Reuses an existing "柱偏心距" type so SetDimensionTypeEle does not try to duplicate it
            ' again.
            If ele.Name = "柱偏心距" Then
                VtDimentyp = CType(ele, DimensionType)
                Exit For
            End If
        Next

        '柱集合
        Dim listColumns = GetRevitElementClass.GetElementByClassName(doc, "框架柱", newview)
        '暗柱集合
        Dim listDark = GetRevitElementClass.GetElementByClassName(doc, "墙柱", newview)


        '柱+暗柱集合
        Dim listCol As New List(Of Element)
        listCol.AddRange(listColumns)
        listCol.AddRange(listDark)

        '砼内墙集合
        Dim listInnerWall = GetRevitElementClass.GetElementByClassName(doc, "砼内墙", newview)
        '砼外墙集合
        Dim listOutSideWall = GetRevitElementClass.GetElementByClassName(doc, "砼外墙", newview)
        Dim listHWall As New List(Of Element)
        listHWall.AddRange(listInnerWall)
        listHWall.AddRange(listOutSideWall)

        Dim listElementType As List(Of Element) = CType(New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements(), List(Of Element))
        Dim VtLineAnging As ElementType = Nothing
        ' An existing "对角线 2mm" tick type is picked up here for the same reason: it is passed as
        ' newEle to avoid a duplicate-name copy.
        For Each ele As ElementType In listElementType
            If ele.Name = "对角线 2mm" Then
                VtLineAnging = ele
                Exit For
            End If
        Next

        SetDimensionTypeEle(VtDimentyp, ListDimensionType, VtLineAnging, doc)
        Dim VtHrGrid1 As Grid = Nothing
        Dim VtHrGrid2 As Grid = Nothing


        Dim lstGrid = New List(Of Element)

        '设置比较的距离为无穷值
        Dim VtDisMin As Double = Double.MaxValue '第一条平行轴 和轴标注点的最小距离
        Dim HrDisMin As Double = Double.MaxValue ' 第二条平行轴 和轴标注点的最小距离


        '柱标记,根据标记族的类型筛选
        Dim ColTagfamily As Family = CreateDetailElement.GetFamily(doc, "CX-柱标记")
        Dim listClossFamilySymbol = RevitVersionClass.GetFamilySymbols(ColTagfamily)
        ' The first symbol of each tag family is used as the tag type.
        Dim ColTag = CType(listClossFamilySymbol(0), FamilySymbol)

        '墙标记
        Dim WallTagfamily As Family = CreateDetailElement.GetFamily(doc, "CX-墙标记")
        Dim listWallFamilySymbol = RevitVersionClass.GetFamilySymbols(WallTagfamily)
        Dim wallTagSymbol = CType(listWallFamilySymbol(0), FamilySymbol)

        For Each ele In listCol
            Dim locCol As LocationPoint = TryCast(ele.Location, LocationPoint)
            Dim pc As XYZ = Nothing
            ' When the element has no point location, TryCast leaves locCol as Nothing. Reading
            ' .Point then throws, and the element is skipped.
            Try
                pc = locCol.Point
            Catch ex As Exception
                Continue For
            End Try

            Dim tx = CType(ele, FamilyInstance).GetTransform()
            Dim detm = tx.Determinant

            ' The head is offset 3.7 ft along model -X and 1.2 ft along model +Y from the column
            ' point, regardless of the view orientation.
            Dim pctag = New XYZ(pc.X - 3.7, pc.Y + 1.2, pc.Z)
            '创建标记
            Dim indtag As IndependentTag = Nothing
            Try
                ' If tag creation throws, this column is skipped and the rest are still
                ' tagged.
                indtag = RevitVersionClass.IndependentTagCreate(doc, newview, ele, pc)
            Catch ex As Exception
                Continue For
            End Try
            If ColTag IsNot Nothing And (indtag.GetTypeId() IsNot ColTag.Id) Then
                indtag.ChangeTypeId(ColTag.Id)
            End If

            indtag.HasLeader = True '是否显示引线
            indtag.GetParameters("引线")(0).Set(1)


            indtag.TagHeadPosition = pctag
            ' A tag that shows no text is deleted straight away.
            If (indtag.TagText.Equals("")) Then
                doc.Delete(indtag.Id)
            End If


            '根据柱子附近两个轴标注
            For Each geterid As ElementId In listGrid
                Dim gr = CType(doc.GetElement(geterid), Grid)
                If gr.Curve.Distance(pc) < VtDisMin Then
                    VtHrGrid1 = gr
                    VtDisMin = gr.Curve.Distance(pc)
                End If
            Next
            ' Second pass: the nearest grid that is not parallel to the first, so the pair crosses
            ' near the column.
            For Each geterid As ElementId In listGrid
                Dim gr = CType(doc.GetElement(geterid), Grid)
                If Not RevitGeometryLib.GeometryCalculation.IsParallelLine(gr.Curve, VtHrGrid1.Curve) Then
                    If gr.Curve.Distance(pc) < HrDisMin Then
                        VtHrGrid2 = gr
                        HrDisMin = gr.Curve.Distance(pc)
                    End If
                End If
            Next
            lstGrid.Add(VtHrGrid2)
            lstGrid.Add(VtHrGrid1)
            Dim dtstart As DateTime = DateTime.Now

            Dim dtend As DateTime = DateTime.Now
            Dim dtnow = (dtend - dtstart).TotalMilliseconds

            ' The distance minimums are reset for each column. VtHrGrid1 and VtHrGrid2 themselves
            ' are not reset and are overwritten on the next pass.
            VtDisMin = Double.MaxValue ' 第一条平行轴 和轴标注点的最小距离
            HrDisMin = Double.MaxValue ' 第二条平行轴 和轴标注点的最小距离
            lstGrid.Clear()
        Next

        WallTag(listHWall, newview, wallTagSymbol)
    End Sub

    ''' <summary>
    ''' 墙的标记
    ''' </summary>
    ''' <param name="listWall"></param>
    ''' <param name="newview"></param>
    Public Shared Sub WallTag(listWall As List(Of Element), newview As View, HWallSymbol As FamilySymbol)
        ' Every wall must have a LocationCurve and a "体积" parameter; the casts below assume both.
        For Each ele In listWall
            '体积为0的不标记
            Dim vall = ele.GetParameters("体积")(0).AsDouble()
            If vall = 0 Then Continue For

            Dim angle As Double
            Dim pmid As XYZ
            ' For an arc, the tangent at the normalized midpoint is used. For a line, its
            ' direction is used. Only the Y component of the unit vector is kept.
            If TypeOf CType(ele.Location, LocationCurve).Curve Is Arc Then
                angle = CType(CType(ele.Location, LocationCurve).Curve, Arc).ComputeDerivatives(0.5, True).BasisX.Normalize().Y
                pmid = CType(CType(CType(ele.Location, LocationCurve).Curve, Arc), Curve).Evaluate(0.5, True)
            Else
                angle = CType(CType(ele.Location, LocationCurve).Curve, Line).Direction.Y
                pmid = CType(CType(CType(ele.Location, LocationCurve).Curve, Line), Curve).Evaluate(0.5, True)
            End If


            Dim IsFirstDirect As Boolean = True
            ' |Y| > 0.5 means the wall runs more than 30° away from the X axis. For example, a
            ' direction of (0.6, 0.8, 0) gives 0.8, so the tag is offset along -X instead of +Y.
            If Math.Abs(angle) > 0.5 Then
                IsFirstDirect = False
            End If


            Dim pmw As New XYZ(pmid.X, pmid.Y, pmid.Z)
            ' 8.202099737532809 ft is 2500 mm; dividing by 3.125 gives 2.625 ft, which is 800 mm.
            Dim cntLen = 8.202099737532809 / 3.125
            ' Both ends of the tag line are set to the view level's elevation, so the line lies in
            ' the view's plane.
            Dim Elev = newview.GenLevel.Elevation
            If IsFirstDirect Then
                pmw = New XYZ(pmw.X, pmw.Y + cntLen, Elev)
            Else
                pmw = New XYZ(pmw.X - cntLen, pmw.Y, Elev)
            End If

            If Not HWallSymbol.IsActive Then
                HWallSymbol.Activate()
            End If
            ' The tag is a line-based detail instance that runs from the wall midpoint to the
            ' offset point.
            Dim mline As Line = Line.CreateBound(New XYZ(pmid.X, pmid.Y, Elev), pmw)

            ' This goes through the shared FuncIxreVik.PubModule.doc rather than a parameter, so
            ' that field must refer to the document that owns these walls.
            Dim strname As String = FuncIxreVik.PubModule.doc.GetElement(ele.GetTypeId()).GetParameters("类型标记")(0).AsString()
            ' In VB a Nothing string equals "", so walls with a missing or empty type mark both
            ' get no tag.
            If strname <> "" Then
                Dim instance As FamilyInstance = Nothing
                Try
                    instance = FuncIxreVik.PubModule.doc.Create.NewFamilyInstance(mline, HWallSymbol, newview)
                Catch ex As Exception
                    Continue For
                End Try
                ' The wall type's "类型标记" is copied onto the tag's "墙名称" parameter.
                CType(instance, Element).GetParameters("墙名称")(0).Set(FuncIxreVik.PubModule.doc.GetElement(ele.GetTypeId()).GetParameters("类型标记")(0).AsString())
            End If
        Next
    End Sub
#End Region

#Region "CreateDimen"

    ''' <summary>
    ''' 创建标注及标注类型
    ''' </summary>
    ''' <param name="DimensionTypeEle"></param>
    ''' <param name="DimensionTypeList"></param>
    ''' <param name="newEle"></param>
    ''' <param name="dimenName"></param>
    ''' <param name="eletypeName"></param>
    ''' <param name="eletypeLen"></param>
    ''' <param name="doc"></param>
    Public Shared Sub CreateDimen(ByRef DimensionTypeEle As DimensionType, ByVal DimensionTypeList As List(Of Element), ByVal newEle As ElementType, ByVal dimenName As String, ByVal eletypeName As String, ByVal eletypeLen As Double, doc As Document)
        ' Opens and commits its own transaction, so it must be called while no other transaction
        ' is open on doc.
        Using dee As New Transaction(doc, "dimension")
        dee.Start()

        ' Follows the same type-selection and setup order as SetDimensionTypeEle, but with
        ' caller-supplied names, a tick length in millimetres and a 3 mm text size.
        If (DimensionTypeEle Is Nothing) AndAlso (DimensionTypeList.Count > 0) Then
            For Each ele As Element In DimensionTypeList
                If ele.Name = "箭头 - 2.5mm Arial" AndAlso CType(ele, DimensionType).FamilyName.Contains("线性") Then
                    DimensionTypeEle = CType(ele, DimensionType).Duplicate(dimenName)
                    Exit For
                End If
            Next
            If DimensionTypeEle Is Nothing Then
                For i As Integer = 0 To DimensionTypeList.Count - 1
                    Dim dt = CType(DimensionTypeList.Item(i), DimensionType)
                    If dt.FamilyName = "线性尺寸标注样式" Then
                        If dt.GetParameters("记号") Is Nothing Then Continue For
                        DimensionTypeEle = CType(DimensionTypeList.Item(i), DimensionType).Duplicate(dimenName)
                        Exit For
                    End If
                Next
            End If
            ' A failure while swapping the tick type is shown in a message box, and the remaining
            ' parameters are still set.
            Try
                For Each para As Autodesk.Revit.DB.Parameter In DimensionTypeEle.Parameters
                    If para.Definition.Name = "记号" Then
                        Dim EleType = CType(doc.GetElement(para.AsElementId()), ElementType)
                        Dim eletypeNew As ElementType = Nothing

                        '判读是否主柱下面的夹角度数
                        If newEle Is Nothing Then
                            eletypeNew = EleType.Duplicate(eletypeName)
                        Else
                            eletypeNew = newEle
                        End If

                        '设置记号尺寸
                        For Each pp As Autodesk.Revit.DB.Parameter In eletypeNew.Parameters
                            If pp.Definition.Name = "记号尺寸" Then
                                ' eletypeLen is in millimetres; dividing by 304.8 gives the feet
                                ' the API stores. For example, 2 becomes about 0.00656.
                                pp.Set(eletypeLen / 304.8)
                                Exit For
                            End If
                        Next

                        para.Set(eletypeNew.Id)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message.ToString + ex.StackTrace)
            End Try
            '记号线宽设置为1
            DimensionTypeEle.GetParameters("记号线宽")(0).Set(1)
            '尺寸界线控制点设置为1
            DimensionTypeEle.GetParameters("尺寸界线控制点")(0).Set(1)
            '尺寸界线长度设置为6
            DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("6")
            '尺寸界线延伸设置为1
            DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("1")
            '尺寸标注线延长设置为1
            DimensionTypeEle.GetParameters("尺寸标注线延长")(0).SetValueString("1")
            '文字偏移设置为1
            DimensionTypeEle.GetParameters("文字偏移")(0).SetValueString("1")
            '文字字体另存为RomanS
            DimensionTypeEle.GetParameters("文字字体")(0).Set("RomanS")
            '文字背景另存为透明
            DimensionTypeEle.GetParameters("文字背景")(0).Set(1)
            '粗体另存为窄
            DimensionTypeEle.GetParameters("粗体")(0).Set(1)
            '颜色另存为黑色
            DimensionTypeEle.GetParameters("颜色")(0).Set(0)
            '文字大小设置为3mm
            DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("3")
            '宽度系数设置为0.7
            If DimensionTypeEle.LookupParameter("宽度系数") IsNot Nothing Then
                DimensionTypeEle.GetParameters("宽度系数")(0).SetValueString("0.7")
            Else
                If (DimensionTypeEle.LookupParameter("宽度因子") IsNot Nothing) Then
                    DimensionTypeEle.GetParameters("宽度因子")(0).SetValueString("0.7")
                End If
            End If
            SetDimensionTypeUnitFormat(DimensionTypeEle)
        End If
        ' This runs even when an existing type was passed in, so reused types also get the unit
        ' format. Newly created types have it applied twice.
        SetDimensionTypeUnitFormat(DimensionTypeEle)
        dee.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' 设置标注单位
    ''' </summary>
    ''' <param name="dimensionTypeEle"></param>
    ''' <remarks></remarks>
    Private Shared Sub SetDimensionTypeUnitFormat(ByRef dimensionTypeEle As DimensionType)
        Try
            ' The read–modify–write round trip goes through the version helper. An Accuracy of 1
            ' rounds displayed values to whole units.
            Dim unitFormat = RevitLibIxreVik.RevitVersionClass.GetUnitsFormatOptions(dimensionTypeEle)
            RevitLibIxreVik.RevitVersionClass.SetFormatOptions(unitFormat)
            unitFormat.Accuracy = 1
            RevitLibIxreVik.RevitVersionClass.SetUnitsFormatOptions(dimensionTypeEle, unitFormat)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "CreateTagByGrid"
    ''' <param name="grider">轴网的id </param>
    ''' <param name="xgrid">x轴方向的轴网</param>
    ''' <param name="ygrid">y轴方向的轴网</param>
    ''' <param name="totalGrid">所有直线轴网集合</param>
    ''' <remarks></remarks>
    Public Shared Sub GetXYGrid(ByVal grider As IEnumerable(Of ElementId), ByRef xgrid As List(Of Grid), ByRef ygrid As List(Of Grid), ByRef totalGrid As List(Of Grid), ByVal doc As Document)
        ' Straight grids are sorted by exact axis direction. A grid along ±Y goes to ygrid and one
        ' along ±X goes to xgrid. A diagonal straight grid only goes into totalGrid, and curved
        ' grids go nowhere.
        Dim vtReversWt = New XYZ(-1, 0, 0)
        Dim vtPositWt = New XYZ(1, 0, 0)

        Dim vtReversHt = New XYZ(0, -1, 0)
        Dim vtPositHt = New XYZ(0, 1, 0)

        For Each ir In grider
            ' All three lists are appended to rather than created, so the caller must pass lists
            ' that already exist.
            Dim s As Grid = CType(doc.GetElement(ir), Grid)
            Dim curv As Curve = s.Curve
            Dim locurv As Line = TryCast(curv, Line)
            If Nothing Is locurv Then
                Continue For
            End If
            Dim pitStart = locurv.Direction
            totalGrid.Add(s)
            If (pitStart.IsAlmostEqualTo(vtReversHt) OrElse pitStart.IsAlmostEqualTo(vtPositHt)) Then
                '得到y轴的轴
                ygrid.Add(s)
            End If

            If (pitStart.IsAlmostEqualTo(vtReversWt) OrElse pitStart.IsAlmostEqualTo(vtPositWt)) Then
                '得到x轴的轴
                xgrid.Add(s)
            End If
        Next
    End Sub


#End Region
End Class
#End Region
