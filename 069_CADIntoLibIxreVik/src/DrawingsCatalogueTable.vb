' Lets the user drag a box in the active Revit view and, from the drawing under it, finds a
' drawing-catalogue table's header row, recording each header's width in NameDic and the header's
' height in Heigh. InitTableForm clears the shared RevitDwgClass collections and starts the pick;
' PickBox then hands the box to PickBoxChange, which runs PickBoxData and then DoTable.
' PickBoxData takes lines and text from one of three sources: the shared AllLayerCol, a family
' file opened from path, or the view's own annotations. It turns them into CAD graphics and has
' ComTableServer build text cells. DoTable groups keyword cells into rows by Y, takes the row with
' most keywords as the header, and measures widths and height from it.
Imports Autodesk.Windows
Imports RevitLibIxreVik
Imports CadLib
Imports FuncIxreVik

Public Class DrawingsCatalogueTable
    ''' <summary>
    ''' Family file opened by PickBoxData when AllLayerCol is empty but the pick box overlaps
    ''' annotations, so it must be set before such a pick.
    ''' </summary>
    Public path As String
    ''' <summary>
    ''' Header text with whitespace removed, mapped to its width scaled by the coefficient; entries
    ''' accumulate across picks and an existing key is never overwritten.
    ''' </summary>
    Public NameDic As New Dictionary(Of String, Double)
    ''' <summary>
    ''' Distance from the bottom of the header text down to the nearest qualifying line below it;
    ''' stays Double.MaxValue if no line qualifies.
    ''' </summary>
    Public Heigh As Double = 0

    ''' <summary>
    ''' Substrings that mark a header cell; matching is done on text stripped of spaces, tabs and
    ''' line breaks.
    ''' </summary>
    Private KeyWordList As List(Of String) '关键字

    Public Sub New()
        KeyWordList = New List(Of String) From {"序号", "图别", "图号", "图纸名称", "图名", "图幅", "版本", "日期"}
    End Sub

    ''' <summary>
    ''' Clears the three shared collections before picking, so that leftovers from an earlier pick
    ''' cannot flow into ColGJ in PickBoxData.
    ''' </summary>
    Public Sub InitTableForm(m_doc As Autodesk.Revit.DB.Document, ByVal commandData As Autodesk.Revit.UI.ExternalCommandData)
        ''初始化
        FuncIxreVik.RevitDwgClass.InitData(commandData)
        FuncIxreVik.RevitDwgClass.ZFCol.Clear()
        FuncIxreVik.RevitDwgClass.ZLCol.Clear()
        FuncIxreVik.RevitDwgClass.AllLayerCol.Clear()
        PickBox(m_doc)
    End Sub

    ''' <summary>
    ''' 拾取(级联选择)
    ''' </summary>
    Public Sub PickBox(m_doc As Autodesk.Revit.DB.Document)
        Try
            ' The application window is brought to the front before the box pick starts.
            AnalogButton.AnalogButton.SetForegroundWindow(ComponentManager.ApplicationWindow) ''置顶

            ' A cancelled pick raises OperationCanceledException, which is swallowed silently
            ' below; any other exception is shown to the user in a dialog.
            Dim pickedBox As Autodesk.Revit.UI.Selection.PickedBox = FuncIxreVik.RevitDwgClass.PickBox("")
            If pickedBox IsNot Nothing Then
                PickBoxChange(m_doc, pickedBox)
            End If
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
        Catch ex As Exception
            Autodesk.Revit.UI.TaskDialog.Show("提示", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Extracts data for the picked box and builds the header data, calling SetOk only when DoTable
    ''' was reached with at least one cell.
    ''' </summary>
    Public Sub PickBoxChange(m_doc As Autodesk.Revit.DB.Document, ByVal pickBox As Autodesk.Revit.UI.Selection.PickedBox)
        ' A box whose diagonal between Max and Min is under 1 unit counts as a click with no area
        ' and is rejected.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then
            Autodesk.Revit.UI.TaskDialog.Show("提示", "未框选到图纸，请重新框选")
            Exit Sub
        End If


        Dim importInstances As Collections.Generic.IList(Of Autodesk.Revit.DB.Element) = New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Autodesk.Revit.DB.ImportInstance)).ToElements()

        m_doc.Save() ''保存一下
        ' Each import instance in the active view is processed against the box corners; as soon as
        ' ZThickLayerCol holds anything afterwards, the method stops and no table is built.
        For k As Integer = 0 To importInstances.Count - 1
            FuncIxreVik.RevitDwgClass.TiquAllByBoundbox(CType(importInstances(k), Autodesk.Revit.DB.ImportInstance), pickBox.Max, pickBox.Min, True, True) ''只选择标识符、表格、引线注释、门窗三种的
            If FuncIxreVik.RevitDwgClass.ZThickLayerCol.Count > 0 Then
                Exit Sub
            End If
        Next

        ' lineList and IsFromRFA are filled by PickBoxData through ByRef and then passed on to
        ' DoTable.
        Dim lineList As New List(Of CadLib.PolyLineBlock)
        Dim list As New List(Of RebarChange.Cell)
        Dim IsFromRFA As Boolean = False
        list = PickBoxData(m_doc, pickBox, lineList, IsFromRFA)
        If list Is Nothing OrElse list.Count = 0 Then Exit Sub
        DoTable(list, lineList, IsFromRFA)


        AnalogButton.AnalogButton.SetOk()
    End Sub

    ''' <summary>
    ''' 按文字的高度确定是一行, 认为高度相近的文字肯定是同一行
    ''' </summary>
    ''' <param name="list">文字数据</param>
    ''' <param name="lineList">线条信息, 目前主要是获取高度信息 </param>
    ''' <param name="IsFromRFA">文字是否从单独RFA文件提取的</param>
    Private Sub DoTable(ByVal list As List(Of RebarChange.Cell), lineList As List(Of CadLib.PolyLineBlock), IsFromRFA As Boolean)
        ' Builds rows from keyword cells, picks the header row, then fills NameDic and Heigh;
        ' every Y comparison uses coordinates multiplied by Coefficient.
        If list Is Nothing OrElse list.Count = 0 Then Exit Sub
        Dim Coefficient As Integer = 1 '如果是从RFA文件提取的文字, 提取出来的信息是*100的
        If IsFromRFA Then
            Coefficient = 100
        End If

        Dim BigY As Double = 0 '搜索到的最大值
        Dim TopY As Double = 0 '顶部Y值
        ' Tolerance, in scaled units, for matching the header row's YMax and for filtering lines.
        Dim Alph As Integer = 10

        ' Row key is the scaled YMax, or a running midpoint once several cells join; each value
        ' holds that row's keyword cells.
        Dim XLDic As New Dictionary(Of Double, List(Of RebarChange.Cell))
        For i As Integer = 0 To list.Count - 1
            Dim curC As RebarChange.Cell = list(i)
            If ContainKeyWord(curC) Then '名称中是否包含关键字
                Dim IndexNum As Double = 0
                ' Example: a keyword cell at scaled YMax 1000 creates key 1000; a second at 1006
                ' is within 10, so key 1000 is replaced by (1000+1006)/2 = 1003 with both cells.
                If KeyWithinWc(curC, XLDic, Coefficient, IndexNum, 10) Then '是否已有高度相近的一行, 其键为IndexNum
                    Dim newCurC As List(Of RebarChange.Cell) = XLDic(IndexNum)
                    newCurC.Add(curC)
                    XLDic.Remove(IndexNum)
                    Dim centerNum As Double = (IndexNum + curC.Union.DblMbr.YMax * Coefficient) / 2
                    XLDic.Add(centerNum, newCurC)
                Else
                    XLDic.Add(curC.Union.DblMbr.YMax * Coefficient, New List(Of RebarChange.Cell) From {curC})
                End If
            End If
        Next

        If XLDic.Count = 0 Then Exit Sub

        ''关键字最多的行视为第一行
        Dim MaxList As List(Of RebarChange.Cell) = XLDic.OrderByDescending(Function(x) x.Value.Count).First.Value
        ' A single keyword match is not enough to treat a row as a table header.
        If MaxList.Count < 2 Then Exit Sub ''如果少于两个关键字,不管
        ' BigY and TopY come from the first cell of the header row only and serve as the header's
        ' top and bottom.
        BigY = MaxList(0).Union.DblMbr.YMax * Coefficient
        TopY = MaxList(0).Union.DblMbr.YMin * Coefficient
        Dim StartXdic As New Dictionary(Of String, List(Of Double)) ''记录第一行内容的开头X值

        For i As Integer = 0 To list.Count - 1
            Dim curC As RebarChange.Cell = list(i)
            ' Every cell, keyword or not, whose scaled YMax lies within Alph of BigY is taken as
            ' part of the header row.
            If Math.Abs(curC.Union.DblMbr.YMax * Coefficient - BigY) < Alph Then
                Dim curContent As String = curC.Text.Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "").Replace(vbLf, "")
                ' Duplicate header texts keep the X range of the first occurrence; XMin and XMax
                ' are stored unscaled and scaled only when the width is computed.
                If Not StartXdic.Keys.Contains(curContent) Then
                    StartXdic.Add(curContent, New List(Of Double) From {curC.Union.DblMbr.XMin, curC.Union.DblMbr.XMax})
                End If
            End If
        Next

        ''对内容同样按X值排序
        For Each onekvp As KeyValuePair(Of String, List(Of Double)) In (From num In StartXdic Order By num.Value.Item(0)).ToList
            ' Entries are added in left-to-right order of their XMin; the width is (XMax - XMin) *
            ' Coefficient.
            If Not NameDic.Keys.Contains(onekvp.Key) Then
                NameDic.Add(onekvp.Key, Math.Abs((onekvp.Value(1) - onekvp.Value(0)) * Coefficient))
            End If
        Next


        Heigh = Double.MaxValue ''标题高度
        ' Heigh becomes the smallest gap between TopY and a line start lying more than Alph below
        ' TopY. Example: TopY 500 with lines starting at 495, 480 and 300 gives 495 skipped (495
        ' >= 490), 480 giving 20 and 300 giving 200, so Heigh = 20.
        For i As Integer = 0 To lineList.Count - 1
            Dim curLineB As CadLib.PolyLineBlock = lineList(i)
            Dim Begpt As New CadLib.PointDouble
            Dim Endpt As New CadLib.PointDouble
            curLineB.GetBegEndPoint(Begpt, Endpt)
            ' Lines whose start lies more than Alph above their end are skipped.
            If Begpt.Y * Coefficient - Endpt.Y * Coefficient > Alph Then ''排除一些倾斜的线条
                Continue For
            ElseIf Begpt.Y * Coefficient >= TopY - Alph Then
                Continue For
            ElseIf Math.Abs(TopY - Begpt.Y * Coefficient) < Heigh Then
                Heigh = Math.Abs(TopY - Begpt.Y * Coefficient)
            End If
        Next

    End Sub

    ''' <summary>
    ''' 某一个表格里面的文字是否在同一行, 认为高度相近的文字肯定是同一行
    ''' </summary>
    ''' <param name="curCell"></param>
    ''' <param name="CellDic"></param>
    ''' <param name="coefficient">长度系数, 有些是乘以100以后取整数值的, 有些是正常尺寸</param>
    ''' <returns></returns>
    Public Function KeyWithinWc(ByVal curCell As RebarChange.Cell, ByRef CellDic As Dictionary(Of Double, List(Of RebarChange.Cell)), coefficient As Integer, ByRef IndexNum As Double, Optional ByVal wc As Integer = 10) As Boolean
        ' Returns the first existing row key within wc of the cell's scaled YMax, handing it back
        ' through IndexNum; CellDic itself is left unchanged.
        For Each CellKvp As KeyValuePair(Of Double, List(Of RebarChange.Cell)) In CellDic
            If Math.Abs(CellKvp.Key - curCell.Union.DblMbr.YMax * coefficient) < wc Then
                IndexNum = CellKvp.Key
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 是否包含关键字
    ''' </summary>
    ''' <param name="curCell"></param>
    ''' <returns></returns>
    Public Function ContainKeyWord(ByVal curCell As RebarChange.Cell) As Boolean
        ' Spaces, tabs, CRLF and LF are removed before matching, so text such as "图 号" still
        ' matches "图号".
        Dim curContent As String = curCell.Text.Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "").Replace(vbLf, "")
        For Each tK As String In KeyWordList
            If curContent.Contains(tK) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 图纸拾取按文字匹配的
    ''' </summary>
    Private Function PickBoxData(m_doc As Autodesk.Revit.DB.Document, pickBox As Autodesk.Revit.UI.Selection.PickedBox, ByRef lineList As List(Of CadLib.PolyLineBlock), ByRef IsFromRFA As Boolean) As List(Of RebarChange.Cell)
        ' Deduplicated text blocks; each new text is compared with all of those already kept.
        Dim textList As New List(Of CadLib.TextObjectBlock)

        ' Stays True except in the family-file branch, where the final overlap test against MBR is
        ' skipped because that geometry comes from another document.
        Dim All As Boolean = True ''判断是CAD部件生成的图纸还是revit生成的图纸

        ' The box diagonal as a line; its converted MBR is the region used in the final filter.
        Dim pickBoxLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(pickBox.Min, pickBox.Max)

        Dim annotatySymbolCol As New List(Of Autodesk.Revit.DB.Element)
        annotatySymbolCol.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_GenericAnnotation).ToList)
        annotatySymbolCol.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_TitleBlocks).ToList)

        Dim pickBoxMBR As New CadLib.MBRDoubleVar
        ' Revit internal feet are multiplied by 304.8 to give millimetres, the units in which
        ' element MBRs are compared.
        pickBoxMBR.XMax = pickBox.Max.X * 304.8
        pickBoxMBR.YMax = pickBox.Max.Y * 304.8
        pickBoxMBR.XMin = pickBox.Min.X * 304.8
        pickBoxMBR.YMin = pickBox.Min.Y * 304.8
        If annotatySymbolCol.Count > 0 Then ''如果有表格
            ' Only generic annotations and title blocks whose view bounding box overlaps the
            ' picked area are kept; whether any remain decides the branch below.
            annotatySymbolCol = annotatySymbolCol.Where(Function(x) GraphicsMathLib.OverlayClass.IsMbrOver(RevitTransCadGraphy.GetMbrByBoundingBox(x.BoundingBox(m_doc.GetElement(x.OwnerViewId))), pickBoxMBR)).ToList
        End If


        Dim MBR As CadLib.MBRDoubleVar = FuncIxreVik.CADConvertClass.GetGraphyByElem(pickBoxLine).DblMbr
        Dim ColGJ As New Collection
        ' First source: everything already gathered in the shared AllLayerCol is flattened into
        ' ColGJ.
        If FuncIxreVik.RevitDwgClass.AllLayerCol IsNot Nothing AndAlso FuncIxreVik.RevitDwgClass.AllLayerCol.Count > 0 Then ''从CAD部件转化来的图纸
            For Each colls As Collection In FuncIxreVik.RevitDwgClass.AllLayerCol
                For Each XX In colls
                    ColGJ.Add(XX)
                Next
            Next
        ElseIf annotatySymbolCol.Count > 0 Then ''是从RFA获取到的图纸
            ' Second source: lines and text notes are read from the family document at path,
            ' without any overlap test against the pick box.
            IsFromRFA = True
            All = False
            Dim tmpDoc As Autodesk.Revit.DB.Document = m_doc.Application.OpenDocumentFile(path) ''打开族文档, 获取数据
            Dim TotAnno As New List(Of Autodesk.Revit.DB.Element)
            TotAnno.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(tmpDoc).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Lines).ToList)
            TotAnno.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(tmpDoc).OfClass(GetType(Autodesk.Revit.DB.TextNote)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_TextNotes).ToList)
            For Each ann As Autodesk.Revit.DB.Element In TotAnno
                Dim annBox As Autodesk.Revit.DB.BoundingBoxXYZ = ann.BoundingBox(tmpDoc.GetElement(ann.OwnerViewId)) '当选择的几个带标识符的表格非常近的时候, 用pickbox会捕捉到相邻的表格的文字
                Dim annMbr As New CadLib.MBRDoubleVar
                annMbr = RevitTransCadGraphy.GetMbrByBoundingBox(annBox)
                ''如果是标注
                If TypeOf (ann) Is Autodesk.Revit.DB.AnnotationSymbol Then
                    ' Text comes from the "表格内容" parameter; if reading it throws, the element is
                    ' skipped.
                    Dim Entity As New FuncIxreVik.CADTextData
                    Dim Width As Double = Math.Abs(annBox.Max.X - annBox.Min.X)
                    Dim Height As Double = Math.Abs(annBox.Max.Y - annBox.Min.Y)
                    Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(annMbr)
                    ' Annotations use their location point, whereas text notes use the MBR origin
                    ' point converted back from millimetres to feet.
                    Dim Point As Autodesk.Revit.DB.XYZ = CType(ann.Location, Autodesk.Revit.DB.LocationPoint).Point
                    Dim Text As String = ""
                    Try
                        Text = RevitLibIxreVik.RevitVersionClass.GetElemParameter(ann, "表格内容").AsString
                    Catch ex As Exception
                        Continue For
                    End Try

                    Entity.Width = Width
                    Entity.Height = Height
                    Entity.Point = Point
                    Entity.Text = Text
                    Entity.Angle = 0
                    ColGJ.Add(Entity)

                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.TextNote Then ''文字注释
                    Dim TextElem As Autodesk.Revit.DB.TextNote = ann
                    Dim TextData As New FuncIxreVik.CADTextData
                    Dim Width As Double = Math.Abs(annBox.Max.X - annBox.Min.X)
                    Dim Height As Double = Math.Abs(annBox.Max.Y - annBox.Min.Y)
                    Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(annMbr)
                    Dim Point As New Autodesk.Revit.DB.XYZ(pt.X / 304.8, pt.Y / 304.8, 0)
                    Dim Text As String = TextElem.Text.ToString
                    TextData.Width = Width
                    TextData.Height = Height
                    TextData.Point = Point
                    TextData.Text = Text
                    TextData.Angle = 0
                    ColGJ.Add(TextData)
                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.FamilyInstance Then
                    Dim TxFamilyInstance As Autodesk.Revit.DB.FamilyInstance = ann
                    RevitGeometryClass.GetLinesByBoundingBox(annBox, ColGJ)
                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.DetailLine Then
                    ColGJ.Add(CType(CType(ann.Location, Autodesk.Revit.DB.LocationCurve).Curve, Autodesk.Revit.DB.Line), Nothing, Nothing, Nothing)
                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.ModelLine Then
                    ColGJ.Add(CType(CType(ann.Location, Autodesk.Revit.DB.LocationCurve).Curve, Autodesk.Revit.DB.Line), Nothing, Nothing, Nothing)
                End If
            Next
            ' The family document is closed without saving once its elements have been copied into
            ' ColGJ.
            tmpDoc.Close(False)
        Else
            ' Third source: detail components, generic annotations, lines and text notes of the
            ' active view, each kept only if its MBR overlaps the pick box.
            Dim TotAnno As New List(Of Autodesk.Revit.DB.Element)
            TotAnno.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Autodesk.Revit.DB.FamilyInstance)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_DetailComponents).ToList)
            TotAnno.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_GenericAnnotation).ToList)
            TotAnno.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Lines).ToList)
            TotAnno.AddRange(New Autodesk.Revit.DB.FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(Autodesk.Revit.DB.TextNote)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_TextNotes).ToList)
            For Each ann As Autodesk.Revit.DB.Element In TotAnno
                Dim annBox As Autodesk.Revit.DB.BoundingBoxXYZ = ann.BoundingBox(m_doc.GetElement(ann.OwnerViewId))
                Dim annMbr As New CadLib.MBRDoubleVar
                annMbr = RevitTransCadGraphy.GetMbrByBoundingBox(annBox)
                If Not GraphicsMathLib.OverlayClass.IsMbrOver(annMbr, pickBoxMBR) Then ''判断碰撞, 只在一定的区域内搜索
                    Continue For
                End If

                ''如果是标注
                If TypeOf (ann) Is Autodesk.Revit.DB.AnnotationSymbol Then
                    Dim Entity As New FuncIxreVik.CADTextData
                    Dim Width As Double = Math.Abs(annBox.Max.X - annBox.Min.X)
                    Dim Height As Double = Math.Abs(annBox.Max.Y - annBox.Min.Y)
                    Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(annMbr)
                    Dim Point As Autodesk.Revit.DB.XYZ = CType(ann.Location, Autodesk.Revit.DB.LocationPoint).Point
                    Dim Text As String = ""
                    Try
                        Text = RevitLibIxreVik.RevitVersionClass.GetElemParameter(ann, "表格内容").AsString
                    Catch ex As Exception
                        Continue For
                    End Try

                    Entity.Width = Width
                    Entity.Height = Height
                    Entity.Point = Point
                    Entity.Text = Text
                    Entity.Angle = 0

                    ColGJ.Add(Entity, Nothing, Nothing, Nothing)
                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.TextNote Then ''文字注释
                    Dim TextElem As Autodesk.Revit.DB.TextNote = ann
                    Dim TextData As New FuncIxreVik.CADTextData
                    Dim Width As Double = Math.Abs(annBox.Max.X - annBox.Min.X)
                    Dim Height As Double = Math.Abs(annBox.Max.Y - annBox.Min.Y)
                    Dim pt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(annMbr)
                    Dim Point As New Autodesk.Revit.DB.XYZ(pt.X / 304.8, pt.Y / 304.8, 0)
                    Dim Text As String = TextElem.Text.ToString
                    TextData.Width = Width
                    TextData.Height = Height
                    TextData.Point = Point
                    TextData.Text = Text
                    TextData.Angle = 0
                    ColGJ.Add(TextData, Nothing, Nothing, Nothing)

                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.FamilyInstance Then
                    Dim TxFamilyInstance As Autodesk.Revit.DB.FamilyInstance = ann
                    ' Family instances contribute lines taken from their bounding box rather than
                    ' text.
                    RevitGeometryClass.GetLinesByBoundingBox(annBox, ColGJ)
                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.DetailLine Then
                    ColGJ.Add(CType(CType(ann.Location, Autodesk.Revit.DB.LocationCurve).Curve, Autodesk.Revit.DB.Line), Nothing, Nothing, Nothing)
                ElseIf TypeOf (ann) Is Autodesk.Revit.DB.ModelLine Then
                    ColGJ.Add(CType(CType(ann.Location, Autodesk.Revit.DB.LocationCurve).Curve, Autodesk.Revit.DB.Line), Nothing, Nothing, Nothing)
                End If
            Next
        End If


        For Each XX In ColGJ
            ' Items that do not convert to a CAD graphic are ignored; when All is True, graphics
            ' outside the pick-box MBR are dropped.
            Dim graphy As CadLib.GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(XX)
            If graphy Is Nothing Then
                Continue For
            End If
            If All Then
                If Not GraphicsMathLib.OverlayClass.IsMbrOver(graphy.DblMbr, MBR) Then
                    Continue For
                End If
            End If

            If TypeOf graphy Is CadLib.PolyLineBlock Then
                ' Polylines go to lineList, which DoTable later uses to find the header height.
                lineList.Add(graphy)
            ElseIf TypeOf graphy Is CadLib.TextObjectBlock Then
                Dim NewText As CadLib.TextObjectBlock = graphy
                ' Text is first passed through CADChangeBase.Replaced, and the deduplication check
                ' runs on the result.
                CADChangeBase.Replaced(NewText)
                Dim isEarly As Boolean = False

                For Each curT As CadLib.TextObjectBlock In textList
                    ' A text counts as already seen when its string matches and both X and Y
                    ' differ by less than 2. Example: "图号" at (100, 50) and again at (101.5, 50.5)
                    ' is kept once.
                    If curT.TextStr = NewText.TextStr AndAlso Math.Abs(curT.X - NewText.X) < 2 AndAlso Math.Abs(curT.Y - NewText.Y) < 2 Then
                        isEarly = True
                    End If
                Next
                If Not isEarly Then
                    textList.Add(NewText)
                End If
            End If
        Next

        Dim result As New List(Of RebarChange.Cell)

        ' The table server builds cells from CadObj plus the collected lines and texts; its cells
        ' are the input DoTable groups into rows.
        Dim ctr As New RebarChange.ComTableServer(GraphicsMathLib.PubModule.CadObj, lineList, textList)

        result = ctr.GetAllTextCells()
        Return result
    End Function

End Class
