' Turns a linked CAD drawing into Revit floors inside a modeless form's external event. Execute
' dispatches on funName: picking text layers (GetTc) fills gfd.floordataList with labels such as
' thickness, level offset and hatch patterns, picking hole layers (GetBd) records layer
' categories, and "create" builds floor types from the grid rows, auto-generates floors, deletes
' those over hole layers and retypes or offsets the rest through bChange and FindSameNameType.
' Picked layers are hidden while picking and shown again afterwards. DrawHatch and DrawCloud draw
' preview elements whose ids DelEle keeps, so the next draw or a "show" removes them. State lives
' in gfd and in the fields c and DelEle, shared across calls.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports CadLib
Imports FuncIxreVik
Imports ComponentFunctionLib
Public Class HideFloorCADs
    Implements IExternalEventHandler

    ''' <summary>
    ''' Reassigned from the active document at the start of every Execute, so the helpers called
    ''' from Execute work on the document that raised the event.
    ''' </summary>
    Public doc As Document

    Public m_app As UIApplication

    ''' <summary>
    ''' Selects the branch Execute runs; values other than the ones compared there leave Execute
    ''' doing nothing beyond refreshing doc and m_app.
    ''' </summary>
    Public funName As String = ""

    ''' <summary>
    ''' Layer category of the most recent pick in GetBd or GetTc; HideTc hides whatever is stored
    ''' here, so the "hide" branch depends on an earlier pick having set it.
    ''' </summary>
    Public c As Category

    Public Categorys As New List(Of Category)

    ''' <summary>
    ''' Form that owns the picked data (CadCol, floordataList, Categorys, TcCategorys, the grid);
    ''' every branch except "hide" reads it, so it must be assigned before the event is raised.
    ''' </summary>
    Public gfd As FloorDataForm
    Public GetCategorys As New List(Of String)

    ''' <summary>
    ''' Holds the ids of preview model lines, groups and revision clouds; DrawHatch, DrawCloud and
    ''' GsVisitable delete these ids one by one and then empty the list.
    ''' </summary>
    Public DelEle As New List(Of ElementId) '调用外部中间 删除已创建的图元

    ''' <summary>
    ''' Runs in Revit's API context when the external event fires, which is why all document changes
    ''' go through here rather than through the form directly.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        m_app = app

        If funName = "hide" Then
            HideTc()


        ElseIf funName = "show" Then

            GsVisitable(app)

            ' Emptying the hole-layer lists after showing them means a later "create" finds no
            ' hole layers in bDelete and keeps every floor.
            gfd.Categorys.Clear()
            gfd.CategoryIDs.Clear()


        ElseIf funName = "GetTc" Then
            GetTc()
            Return
        ElseIf funName = "GetBd" Then
            GetBd()
            Return
        ElseIf funName = "create" Then


            Dim cfds As New List(Of CadFloorData) '当前cad设置的数据
            Dim fts As List(Of Element) = Nothing

            ' When the document has no floor types of this class, creation stops before any
            ' transaction is opened.
            fts = Decorate.GetZsType(doc, Decorate.floorClassid)

            If fts Is Nothing OrElse fts.Count = 0 Then Return

            Dim FloorT As Transaction

            FloorT = New Transaction(app.ActiveUIDocument.Document, "create")
            FloorT.Start()


            Dim nullDx As GetCadFloorData = Nothing '无标注无填充板


            ' Looks for the grid row reserved for floors that carry no label and no hatch; its
            ' width and settlement act as the defaults for unmatched floors.
            For Each gsd As GetCadFloorData In gfd.gcColorSetting.DataSource
                If gsd.pname = "(无标注、无填充板)" Then
                    nullDx = gsd
                    Exit For
                End If
            Next
            If nullDx Is Nothing Then
                ' Without that row the default type is 100 mm thick; 100 / 304.8 converts
                ' millimetres to Revit's internal feet, about 0.328 ft. The returned type becomes
                ' gfd.m_Type, the base type passed to floor generation.
                gfd.m_Type = ComponentFunctionLib.GeometryClass.NewFloorTypeByName(doc, 100 / 304.8, "无标注、无填充板-100", gfd.m_Type, "现浇板")

            Else
                ' For a default row with width 120 this creates or reuses a type named
                ' "无标注、无填充板-120" that is 120 / 304.8 ≈ 0.394 ft thick.
                gfd.m_Type = ComponentFunctionLib.GeometryClass.NewFloorTypeByName(doc, nullDx.width / 304.8, "无标注、无填充板-" & nullDx.width.ToString, gfd.m_Type, "现浇板")

            End If

            For Each gsd As GetCadFloorData In gfd.gcColorSetting.DataSource
                Dim floorName = gsd.pname
                Dim width As Double = gsd.width / 304.8
                Dim settlement As String = gsd.settlement


                ' Rows the user marked deleted are skipped, and the default row was already
                ' handled above.
                If gsd.IsDel OrElse gsd.pname = "(无标注、无填充板)" Then Continue For
                Dim cadfd As New CadFloorData

                cadfd.floorName = floorName
                cadfd.width = width
                ' settlement is a Double on the row; it is turned into text and parsed back, so
                ' 0.05 gives floorCj 0.05 and a value IsNumeric rejects gives 0.
                cadfd.floorCj = GetSettlement(settlement)

                ' One type per row, named from the label plus the width in millimetres, e.g. label
                ' "板厚150" with width 150 gives "板厚150-150".
                cadfd.typeId = ComponentFunctionLib.GeometryClass.NewFloorTypeByName(doc, width, floorName & "-" & gsd.width.ToString, gfd.m_Type, "现浇板").Id

                fts.Add(doc.GetElement(cadfd.typeId))
                cfds.Add(cadfd)
            Next

            ' The types are committed before floors are generated; the same Transaction object is
            ' started again later for the adjustment pass.
            FloorT.Commit()


            Dim li As List(Of ComponentFunctionLib.CheckResult) = New List(Of ComponentFunctionLib.CheckResult)
            ' Counts existing floors of this class on the view's level; the overwrite question is
            ' asked only when there are some, and bDel stays False otherwise.
            Dim com = RevitLibIxreVik.GetRevitElementClass.GetElementIdByClassName(doc, "现浇板", doc.ActiveView.GenLevel)

            Dim bDel As Boolean = False
            If com.Count > 0 Then
                Dim v As TaskDialogResult = TaskDialog.Show("提示：", "是否覆盖原有板？", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                If v = TaskDialogResult.Yes Then bDel = True

            End If
            Dim f As List(Of Element) = New List(Of Element)
            ' If floor creation throws, the error is shown and the form stays open.
            Try
                ' li collects the check results the generator reports; they are shown in a tree
                ' after the floors are adjusted.
                f = ComponentFunctionLib.GeometryClass.AutoCreateFloor_New(m_app, doc, doc.ActiveView.GenLevel, gfd.m_ClassNames, gfd.m_Type, bDel, gfd.ruleInt, 0, li)
            Catch ex As Exception
                MsgBox(ex.Message, , "提示")
                Return

            End Try


            Dim details As New List(Of ElementId)


            ' Revit allows a committed Transaction object to be started again, so FloorT is reused
            ' for deleting and adjusting floors.
            FloorT.Start()

            If f.Count > 0 Then
                For Each fs In f
                    If fs.IsValidObject = False Then Continue For

                    Dim ckgb As GraphicsBlock = Nothing
                    ' ckgb receives the floor outline as a graphics block, in the same
                    ' representation as the drawing objects that bDelete and bChange compare it
                    ' with.
                    Graphics2DLib.Graphics2D.GetBoardGraphy(doc, m_app.Application, fs, ckgb)

                    ' Floors over a hole layer are only collected here; they are deleted after the
                    ' loop, and bChange is not run for them.
                    If bDelete(fs, ckgb) Then '目前保留
                        details.Add(fs.Id)
                    Else

                        If bChange(fs, cfds, ckgb) = False Then
                            ' Unmatched floors get the default row's settlement as their offset:
                            ' settlement -0.05 gives -0.05 × 1000 = -50 mm, then -50 / 304.8 ≈
                            ' -0.164 ft. Without a default row the offset is reset to 0.
                            If nullDx Is Nothing Then fs.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set(0) Else fs.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set((GetSettlement(nullDx.settlement) * 1000) / 304.8)
                        End If
                    End If

                Next
            End If



            For Each ids In details
                doc.Delete(ids)
            Next


            FloorT.Commit()


            GetCategorys.Clear()

            Dim vp As ViewPlan = doc.ActiveView
            ' The success message needs at least one surviving floor: with 5 floors generated and
            ' 5 deleted over holes, no message appears.
            If f.Count > details.Count Then MsgBox("生成成功！", , "提示")

            ' Any check results are listed in a separate modeless window before the floor form
            ' closes.
            If li.Count <> 0 Then
                Dim cf0 = New MisplacementForm
                cf0.InitTreeView(m_app.ActiveUIDocument, li)
                cf0.Show(New PeltaTia.WindowsHandler())
            End If


            gfd.Close()

        ElseIf funName = "DrawHatch" Then


            DrawHatch()


        ElseIf funName = "DrawCloud" Then

            DrawCloud()


        End If

    End Sub

    ''' <summary>
    ''' Redraws the preview of the form's bounding boxes as model lines gathered into one group,
    ''' replacing any earlier preview.
    ''' </summary>
    Private Sub DrawHatch()

        Dim t2 As New Transaction(doc, "DrawHatch")


        ' Each old preview element is deleted in its own transaction, so one that can no longer be
        ' deleted rolls back alone and the rest are still removed.
        If DelEle.Count > 0 Then
            For Each i In DelEle
                Try
                    t2.Start()
                    doc.Delete(i)
                    t2.Commit()
                Catch ex As Exception
                    t2.RollBack()
                End Try
            Next
            DelEle.Clear()
        End If


        Dim lineModel As New List(Of Element)

        For Each b In gfd.BoundingBoxClassList
            Try
                t2.Start()
                ' Lines for one box are committed together; if creating them fails, that box is
                ' skipped and the others are still drawn.
                Dim ml = ComponentFunctionLib.PublicMethod.CreateModelLine(b.Union, doc.ActiveView.GenLevel)
                t2.Commit()
                For Each m As ModelCurve In ml
                    lineModel.Add(m)
                    ' Ids are recorded even if grouping fails later, so the next draw or "show"
                    ' still removes the loose lines.
                    DelEle.Add(m.Id)
                Next
            Catch ex As Exception
                If t2.GetStatus() = TransactionStatus.Started Then t2.RollBack()
            End Try

        Next

        Dim grp As Autodesk.Revit.DB.Group = Nothing
        Try
            t2.Start()
            ' The group type takes the form's text as its name when no other type has it.
            grp = CreatGroup(lineModel, gfd.Text)
            t2.Commit()
        Catch ex As Exception
            If t2.GetStatus() = TransactionStatus.Started Then t2.RollBack()
            grp = Nothing
        End Try
        ' Without a group there is nothing to zoom to or select; the lines stay in the view until
        ' the next cleanup.
        If grp Is Nothing Then Return
        DelEle.Add(grp.Id)
        PeltaTia.RevitCommonClass.CenterInView(m_app.ActiveUIDocument, grp, 6)
        Dim x As New List(Of ElementId)
        x.Add(grp.Id)
        ' Selecting the group right after zooming to it lets the user see the preview at once.
        m_app.ActiveUIDocument.Selection.SetElementIds(x)

    End Sub


    ''' <summary>
    ''' Draws one revision cloud per bounding box in a single transaction, after removing the
    ''' previous preview, then zooms to the first cloud and selects all of them.
    ''' </summary>
    Private Sub DrawCloud()

        Dim t2 As New Transaction(doc, "draw cloud")

        Dim RevisionClouds As New List(Of Element)
        Try

            If DelEle.Count > 0 Then
                For Each i In DelEle
                    Try
                        t2.Start()
                        doc.Delete(i)
                        t2.Commit()
                    Catch ex As Exception
                        t2.RollBack()
                    End Try
                Next
                DelEle.Clear()
            End If

            t2.Start()
            For Each b In gfd.BoundingBoxClassList
                ' A box for which no cloud comes back is skipped, so RevisionClouds can end up
                ' shorter than the box list or empty.
                Dim rcs As RevisionCloud = ComponentFunctionLib.PublicMethod.DrawRevisionCloud(b.Union, Nothing, 500)
                If rcs Is Nothing Then Continue For
                RevisionClouds.Add(rcs)
                DelEle.Add(rcs.Id)
            Next

        Catch ex As Exception
        Finally
            ' Errors inside the drawing loop are swallowed and the transaction is still committed,
            ' keeping the clouds created before the error.
            t2.Commit()
        End Try
        If RevisionClouds.Count = 0 Then Return
        PeltaTia.RevitCommonClass.CenterInView(m_app.ActiveUIDocument, RevisionClouds.First, 6)
        Dim sel As Autodesk.Revit.UI.Selection.Selection = m_app.ActiveUIDocument.Selection
        sel.SetElementIds(RevisionClouds.Select(Function(x) x.Id).ToList)
    End Sub

    ''' <summary>
    ''' Groups the given elements and tries to name the new group type after starName; when Revit
    ''' rejects the name with an ArgumentException, the type keeps the name Revit gave it.
    ''' </summary>
    Private Function CreatGroup(Elements As List(Of Element), starName As String) As Autodesk.Revit.DB.Group
        Dim listIds As New List(Of ElementId)
        Dim grp As Autodesk.Revit.DB.Group = Nothing

        For Each e In Elements
            listIds.Add(e.Id)
        Next
        grp = doc.Create.NewGroup(listIds)
        Try
            grp.GroupType.Name = starName
        Catch ex As Autodesk.Revit.Exceptions.ArgumentException
        End Try

        Return grp
    End Function

    ''' <summary>
    ''' Shows again every hole layer hidden by GetBd in the active view, then deletes the preview
    ''' elements in DelEle. A layer that cannot be toggled is skipped silently.
    ''' </summary>
    Public Sub GsVisitable(app As UIApplication)
        Dim t As New Transaction(app.ActiveUIDocument.Document, "show")
        t.Start()

        For Each c0 As Category In gfd.Categorys

            Try

                c0.Visible(app.ActiveUIDocument.Document.ActiveView) = True

            Catch ex As Exception
            End Try
        Next

        t.Commit()


        ' The same transaction object is restarted for each deletion, so a failed deletion only
        ' rolls back that one element.
        If DelEle.Count > 0 Then
            For Each i In DelEle
                Try
                    t.Start()
                    doc.Delete(i)
                    t.Commit()
                Catch ex As Exception
                    t.RollBack()
                End Try
            Next
            DelEle.Clear()
        End If


    End Sub

    ''' <summary>
    ''' Shows again the text layers hidden during GetTc; GetTc calls it once its picking loop ends,
    ''' so those layers stay hidden only while the user is picking.
    ''' </summary>
    Public Sub TcGsVisitable(app As UIApplication)
        Dim t As New Transaction(app.ActiveUIDocument.Document, "show")
        t.Start()

        For Each c0 As Category In gfd.TcCategorys

            Try

                c0.Visible(app.ActiveUIDocument.Document.ActiveView) = True

            Catch ex As Exception
            End Try
        Next

        t.Commit()
    End Sub


    ''' <summary>
    ''' Parses a settlement value, with 0 for anything IsNumeric rejects: "-0.05" gives -0.05, "abc"
    ''' or an empty string gives 0. Callers multiply the result by 1000 before dividing by 304.8.
    ''' </summary>
    Public Function GetSettlement(floorCj As String) As Double

        If IsNumeric(floorCj) Then
            Return CDbl(floorCj)
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Per-row data prepared for floor creation: width is already in feet, floorCj is the raw
    ''' settlement value, and typeId is the floor type made for the row.
    ''' </summary>
    Public Class CadFloorData
        Public tcName As String
        Public typeId As ElementId
        Public floorName As String
        Public width As Double
        Public floorCj As Double

    End Class

    ''' <summary>
    ''' Tells whether a floor covers any object of a picked hole layer: a text whose insertion point
    ''' lies inside the floor, or a polyline or arc that lies fully inside the floor or crosses one
    ''' of its parts. Returns False when no hole layers were picked.
    ''' </summary>
    Public Function bDelete(floor As Element, floorGb As GraphicsBlock) As Boolean
        For j = 0 To gfd.Categorys.Count - 1
            Dim c As Category = gfd.Categorys(j)
            ' Categorys and CategoryIDs are parallel lists filled together in GetBd, which stores
            ' the import instance id, so this key has the same "instanceId-layerName" form as the
            ' keys in the cached layer data.
            Dim idName As String = gfd.CategoryIDs(j).IntegerValue.ToString & "-" & c.Name

            ' Every cached drawing is searched, not only the one the layer was picked from.
            For Each col As Collection In gfd.CadCol
                If col.Contains(idName) Then
                    Dim dataCol As Collection = col(idName)
                    For Each o In dataCol
                        Dim gb = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(o)
                        If TypeOf gb Is TextObjectBlock Then
                            Dim p = New PointDouble(CType(gb, TextObjectBlock).X, CType(gb, TextObjectBlock).Y)

                            If GraphicsMathLib.OverlayClass.IsPointInGraphy(floorGb, p) Then Return True
                        ElseIf TypeOf gb Is PolyLineBlock OrElse TypeOf gb Is ArcBlock Then
                            If GraphicsMathLib.ComponentMath.IsFullContain(floorGb, gb) Then Return True
                            ' The floor outline is treated as a union block here, and each of its
                            ' parts is tested for intersection separately.
                            For Each g As GraphicsBlock In CType(floorGb, UnionBlock).data

                                Dim bIncept As Boolean = GraphicsMathLib.LayerObjectClass.IsIntersection(g, gb)
                                If bIncept Then Return True
                            Next


                        End If
                    Next


                End If
            Next

        Next

        Return False
    End Function

    ''' <summary>
    ''' Lets the user pick hole layers one after another until the pick is cancelled or fails. Each
    ''' picked layer found in the drawing's data is recorded in gfd.Categorys and CategoryIDs and
    ''' hidden in the active view.
    ''' </summary>
    Public Sub GetBd()

        While True
            Dim ref As Reference = Nothing
            Try
                ' The form is minimized so the user can pick in the view; every path out of the
                ' loop restores it.
                gfd.WindowState = FormWindowState.Minimized

                ref = m_app.ActiveUIDocument.Selection.PickObject(
                ObjectType.PointOnElement, New ImportCadSelectFilter, "拾取板洞")

                Dim el As Element = doc.GetElement(ref)

                Dim ins As ImportInstance = el
                Dim Geometry As GeometryObject = ins.GetGeometryObjectFromReference(ref)

                ' Layer data is extracted only on the first pick of an import instance and cached
                ' in CadCol under its id; later picks reuse the cached collection.
                If gfd.CadCol Is Nothing OrElse Not gfd.CadCol.Contains(el.Id.IntegerValue.ToString) Then

                    FuncIxreVik.RevitDwgClass.m_doc = doc
                    gfd.dataCol = FuncIxreVik.RevitDwgClass.GetDwgLayerData(doc, ins, True, True, True, False, False, True)

                    gfd.CadCol.Add(gfd.dataCol, el.Id.IntegerValue.ToString)
                Else
                    gfd.dataCol = gfd.CadCol(el.Id.IntegerValue.ToString)
                End If


                ' A pick that lands on mesh geometry has no usable line style, so the user is told
                ' to set the layer thickness to 0 and picking ends.
                If TypeOf Geometry Is Mesh Then
                    MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", , "提示：")
                    gfd.WindowState = FormWindowState.Normal
                    Exit Sub

                End If

                Dim GraphicStyle = TryCast(doc.GetElement(Geometry.GraphicsStyleId), GraphicsStyle)

                Dim styleName As String = GraphicStyle.GraphicsStyleCategory.Name

                ' Only layers present in the extracted data are recorded; picks on other layers
                ' leave nothing behind.
                If gfd.dataCol.Contains(ins.Id.IntegerValue.ToString & "-" & styleName) Then
                    gfd.Categorys.Add(GraphicStyle.GraphicsStyleCategory)

                    gfd.CategoryIDs.Add(el.Id)
                    c = GraphicStyle.GraphicsStyleCategory
                    Dim t As New Transaction(m_app.ActiveUIDocument.Document, "hide")
                    t.Start()
                    Try
                        c.Visible(m_app.ActiveUIDocument.Document.ActiveView) = False
                    Catch ex As Exception

                    End Try

                    t.Commit()
                End If

            Catch ex As Exception
                gfd.WindowState = FormWindowState.Normal
                Exit Sub
            Finally

            End Try
        End While
    End Sub


    ''' <summary>
    ''' Lets the user pick CAD layers repeatedly and turns their text labels, or failing those their
    ''' hatches, into rows of gfd.floordataList shown in the grid. Each picked layer is hidden while
    ''' picking continues.
    ''' </summary>
    Public Sub GetTc()


        gfd.WindowState = FormWindowState.Minimized
        Dim pt As XYZ = Nothing

        While True

            Dim ref As Reference = Nothing

            Try


                ref = m_app.ActiveUIDocument.Selection.PickObject(
                ObjectType.PointOnElement, New ImportCadSelectFilter, "拾取CAD")

                Dim el As Element = doc.GetElement(ref)

                Dim ins As ImportInstance = el

                If gfd.CadCol Is Nothing OrElse Not gfd.CadCol.Contains(el.Id.IntegerValue.ToString) Then

                    FuncIxreVik.RevitDwgClass.m_doc = doc

                    ' The extraction flags differ from those used in GetBd, so a drawing first
                    ' cached by one method is reused with that method's data by the other.
                    gfd.dataCol = FuncIxreVik.RevitDwgClass.GetDwgLayerData(doc, ins, True, True, True, True, True, True)

                    gfd.CadCol.Add(gfd.dataCol, el.Id.IntegerValue.ToString)
                Else
                    gfd.dataCol = gfd.CadCol(el.Id.IntegerValue.ToString)
                End If

                Dim Geometry As GeometryObject = ins.GetGeometryObjectFromReference(ref)

                If TypeOf Geometry Is Mesh Then
                    MsgBox("该图层的线条样式厚度不为0，请将厚度设置为0。", , "提示：")
                    ' Leaving the loop here still runs TcGsVisitable, so layers hidden earlier in
                    ' this session are shown again.
                    gfd.WindowState = FormWindowState.Normal
                    Exit While

                End If
                Dim GraphicStyle = TryCast(doc.GetElement(Geometry.GraphicsStyleId), GraphicsStyle)

                Dim styleName As String = GraphicStyle.GraphicsStyleCategory.Name

                If gfd.dataCol.Contains(ins.Id.IntegerValue.ToString & "-" & styleName) Then

                    Dim col As Collection = gfd.dataCol(ins.Id.IntegerValue.ToString & "-" & styleName)
                    ' floorCount records the list size before this layer is read; it decides below
                    ' whether hatches are used.
                    Dim floorCount = gfd.floordataList.Count, CoverGraphyList As New List(Of GraphicsBlock),
                        CoverArcList As New List(Of PointDouble), CadHatchList As New List(Of CADHatchData)

                    ' Matches the first number in a label, with an optional decimal part: "H=120"
                    ' gives "120", "-0.050" gives "0.050".
                    Dim rg As New System.Text.RegularExpressions.Regex("\d+\.?\d*")
                    ' First pass sorts the layer: hatches are kept for later, arc and ellipse
                    ' centres become points, and other non-text objects become graphics blocks
                    ' that FindLine searches for leader lines.
                    For Each o In col
                        If TypeOf o Is CADHatchData Then
                            CadHatchList.Add(o) '填充收集
                        ElseIf TypeOf o Is CADTextData Then

                        ElseIf TypeOf o Is Ellipse OrElse TypeOf o Is Arc Then
                            Dim xyz1 As XYZ = Nothing
                            If TypeOf o Is Ellipse Then xyz1 = CType(o, Ellipse).Center Else xyz1 = CType(o, Arc).Center
                            ' Centres are multiplied by 304.8, the same feet-to-millimetre scale
                            ' used elsewhere in this file, before FindEllipse compares them with
                            ' text boxes.
                            CoverArcList.Add(New PointDouble(xyz1.X * 304.8, xyz1.Y * 304.8))
                        Else
                            Dim gb = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(o)
                            CoverGraphyList.Add(gb)
                        End If
                    Next

                    ' Second pass acts only on objects that convert to text blocks; hatches,
                    ' lines, arcs and ellipses are skipped.
                    For Each o In col
                        If TypeOf o Is CADHatchData Then
                            Continue For
                        ElseIf Not (TypeOf o Is Line OrElse TypeOf o Is Arc) Then
                            If TypeOf o Is Ellipse Then Continue For

                            Dim gb = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(o)
                            If TypeOf gb Is TextObjectBlock Then
                                Dim textgb As TextObjectBlock = gb
                                Dim ft As New GetCadFloorData
                                Dim bIsNumberic As Boolean = False
                                Dim valueStr As String = ""
                                Dim value As Double = 100
                                ' Normalizes the label: upper case, trimmed, tabs removed,
                                ' full-width brackets turned into ASCII, so "（b1）" becomes "(B1)".
                                Dim str As String = UCase(textgb.TextStr).Trim().Replace(vbTab, "").Replace("（", "(").Replace("）", ")")
                                ' Labels containing "@" are ignored.
                                If str.Contains("@") Then Continue For
                                If rg.IsMatch(str) Then '在字符串中查找匹配正则表达式的字符串.

                                    Dim sz = rg.Match(str).Value
                                    ' Tests run in a fixed order and the first match wins: "+",
                                    ' "-", "板厚", "H", brackets, "B", then a bare number. A label
                                    ' such as "H-0.05" is therefore filed as a settlement, not a
                                    ' thickness.
                                    If str.Contains("+") Then
                                        ft.pname = "+" & sz
                                        ' IsContainData swaps ft for the existing row with the
                                        ' same name, so duplicate labels add their text to one row
                                        ' instead of creating a second row.
                                        If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                            ft.Texts.Add(textgb, Nothing)
                                        Else
                                            ft.settlement = CDbl(sz)
                                            ft.Texts.Add(textgb, Nothing)
                                            gfd.floordataList.Add(ft)
                                        End If
                                    ElseIf str.Contains("-") Then
                                        ft.pname = "-" & sz
                                        If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                            ft.Texts.Add(textgb, Nothing)
                                        Else
                                            ' The name string is converted to the Double property,
                                            ' so "-0.050" gives a settlement of -0.05.
                                            ft.settlement = ft.pname
                                            ft.Texts.Add(textgb, Nothing)
                                            gfd.floordataList.Add(ft)
                                        End If
                                    ElseIf str.Contains("板厚") Then
                                        ft.pname = "板厚" & sz
                                        If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                            ft.Texts.Add(textgb, Nothing)
                                        Else
                                            ' Width comes from the number after the last "板":
                                            ' "板厚150" splits into "" and "厚150", giving 150.
                                            ft.width = CDbl(rg.Match(str.Split("板")(str.Split("板").Length - 1)).Value)
                                            ft.Texts.Add(textgb, Nothing)
                                            gfd.floordataList.Add(ft)
                                        End If
                                    ElseIf str.Contains("H") Then
                                        ft.pname = str
                                        If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                            ft.Texts.Add(textgb, Nothing)
                                        Else


                                            ' Width comes from the number after the last "H":
                                            ' "H=120" leaves "=120", giving 120.
                                            ft.width = CDbl(rg.Match(str.Split("H")(str.Split("H").Length - 1)).Value)
                                            ft.Texts.Add(textgb, Nothing)
                                            gfd.floordataList.Add(ft)
                                        End If
                                    ElseIf str.Contains("(") AndAlso str.Contains(")") Then

                                        Dim LineList As List(Of LineBlock) = Nothing
                                        ' LineList is set only when exactly two slanted leader
                                        ' lines are found; otherwise it stays Nothing and bChange
                                        ' falls back to the text's insertion point.
                                        Dim find = FindLine(gb, CoverGraphyList, LineList)

                                        ft.pname = str
                                        If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                            ft.Texts.Add(textgb, LineList)
                                        Else
                                            ft.width = CDbl(sz)
                                            ft.Texts.Add(textgb, LineList)
                                            gfd.floordataList.Add(ft)
                                        End If
                                    ElseIf str.Contains("B") Then
                                        ' "B" labels keep the default width of 100 and settlement
                                        ' 0.
                                        ft.pname = str

                                        If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                            ft.Texts.Add(textgb, Nothing)
                                        Else


                                            ft.Texts.Add(textgb, Nothing)
                                            gfd.floordataList.Add(ft)
                                        End If
                                    ElseIf IsNumeric(str) Then
                                        ' A bare number counts as a thickness label only when a
                                        ' circle or ellipse centre lies inside its text box.
                                        If FindEllipse(CoverArcList, gb) Then
                                            ft.pname = str
                                            If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                                ft.Texts.Add(textgb, Nothing)
                                            Else
                                                ft.width = CDbl(str)
                                                ft.Texts.Add(textgb, Nothing)
                                                gfd.floordataList.Add(ft)
                                            End If
                                        End If

                                    End If
                                End If


                            End If
                        End If
                    Next
                    ' Hatches are used only when this layer produced no text-based rows, and each
                    ' pattern name becomes one row holding every hatch of that pattern.
                    If gfd.floordataList.Count = floorCount Then
                        For Each h In CadHatchList
                            Dim ft As New GetCadFloorData
                            Dim name As String = UCase(h.PatternName).Trim().Replace(vbTab, "")
                            ft.pname = name
                            ft.IsHatch = True
                            If IsContainData(gfd.floordataList, ft.pname, ft) Then
                                ft.Hatchs.Add(h)
                            Else
                                ft.Hatchs.Add(h)
                                gfd.floordataList.Add(ft)
                            End If
                        Next
                    End If

                    ' Rebinding and refreshing is needed so the grid shows rows added to the same
                    ' list instance.
                    gfd.gcColorSetting.DataSource = gfd.floordataList
                    gfd.gcColorSetting.RefreshDataSource()

                    c = GraphicStyle.GraphicsStyleCategory
                    ' The layer is hidden through the shared field c, and it is recorded so
                    ' TcGsVisitable can show it again.
                    HideTc()

                    gfd.TcCategorys.Add(GraphicStyle.GraphicsStyleCategory)

                End If

            Catch ex As Exception
                ' PickObject throws when the user cancels. Cancelling, like a layer with a non-zero
                ' line thickness above, ends the picking loop.
                gfd.WindowState = FormWindowState.Normal

                Exit While
            Finally
            End Try
        End While


        ' Reached on every exit from the loop, so all text layers hidden during this session are
        ' shown again.
        TcGsVisitable(m_app)
    End Sub

    ''' <summary>
    ''' One grid row per distinct label or hatch pattern; it holds the thickness in millimetres, the
    ''' settlement, and the drawing objects that locate the row's floors.
    ''' </summary>
    Public Class GetCadFloorData

        Public Property IsPosition As Boolean = False

        ''' <summary>
        ''' Rows marked deleted are skipped when floor types are created.
        ''' </summary>
        Public Property IsDel As Boolean = False
        Public IsHatch As Boolean = False


        Private _pname As String = ""

        Public Property pname() As String
            Get
                Return _pname
            End Get
            Set(ByVal value As String)
                _pname = value
            End Set
        End Property


        ''' <summary>
        ''' Thickness in millimetres; 100 unless the label supplied a number. Creation divides it by
        ''' 304.8.
        ''' </summary>
        Private _width As Double = 100

        Public Property width() As Double
            Get
                Return _width
            End Get
            Set(ByVal value As Double)
                _width = value
            End Set
        End Property

        Private _settlement As Double = 0
        ''' <summary>
        ''' Each label text maps to its two leader lines, or to Nothing when none were found;
        ''' bChange chooses its test by which of the two it holds.
        ''' </summary>
        Public Texts As New Dictionary(Of TextObjectBlock, List(Of LineBlock))
        Public Hatchs As New List(Of CADHatchData)
        Public Property settlement() As Double
            Get
                Return _settlement
            End Get
            Set(ByVal value As Double)
                _settlement = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' 查找直线图元
    ''' </summary>
    ''' <param name="gb"></param>
    ''' <param name="CueveList"></param>
    ''' <param name="LineList"></param>
    ''' <returns></returns>
    Public Function FindLine(gb As TextObjectBlock, CueveList As List(Of GraphicsBlock), ByRef LineList As List(Of LineBlock)) As Boolean
        ' Grows the text box by 500 on every side, then keeps line blocks that are neither
        ' vertical nor within 1° of horizontal or vertical and that touch the grown box.
        Dim markMbr = gb.DblMbr
        AmplifyMBR(markMbr, 500)

        Dim Lines As New List(Of LineBlock)
        For Each FullGb In CueveList

            If TypeOf FullGb Is LineBlock Then
                Dim la0 As System.Drawing.Point = Nothing, la1 As System.Drawing.Point = Nothing
                CType(FullGb, LineBlock).GetBegEndPoint(la0, la1)
                ' Vertical lines are dropped before Atan2 is computed; the absolute differences
                ' keep the angle between 0 and 90°.
                If Math.Abs(la0.X - la1.X) = 0 Then Continue For
                Dim angle = Math.Atan2(Math.Abs(la0.Y - la1.Y), Math.Abs(la0.X - la1.X))
                If angle < Math.PI / 180 OrElse angle > 89 * Math.PI / 180 Then Continue For
                Dim DspBag As Boolean = GraphicsMathLib.OverlayClass.IsGraphyOverMbr(FullGb, markMbr)

                If DspBag Then
                    Lines.Add(FullGb)
                End If
            End If
        Next

        ' Exactly two lines are needed for a bracketed label to be read as pointing at an area;
        ' with one or three, False is returned and LineList is left unchanged.
        If Lines.Count = 2 Then
            LineList = Lines
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 查找椭圆
    ''' </summary>
    ''' <param name="ElliList"></param>
    ''' <param name="gb"></param>
    ''' <returns></returns>
    Public Function FindEllipse(ElliList As List(Of PointDouble), gb As TextObjectBlock) As Boolean
        ' True when any arc or ellipse centre lies strictly inside the text's box; a centre on the
        ' box edge does not count.
        Dim markMbr = gb.DblMbr

        For Each ptD In ElliList
            If ptD.X < markMbr.XMax AndAlso ptD.X > markMbr.XMin AndAlso ptD.Y < markMbr.YMax AndAlso ptD.Y > markMbr.YMin Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 放大块的边界范围
    ''' </summary>
    ''' <param name="DblMbr"></param>
    Private Sub AmplifyMBR(ByRef DblMbr As MBRDoubleVar, scope As Double)
        ' Expands the box by scope on each side: XMin 0 and XMax 100 with scope 500 become -500
        ' and 600.
        DblMbr.XMax = DblMbr.XMax + scope
        DblMbr.XMin = DblMbr.XMin - scope
        DblMbr.YMax = DblMbr.YMax + scope
        DblMbr.YMin = DblMbr.YMin - scope
    End Sub

    ''' <summary>
    ''' Linear search by name; the first row with an equal pname is returned through floordata, and
    ''' rows with a null pname are skipped.
    ''' </summary>
    Public Function IsContainData(fdatas As List(Of GetCadFloorData), name As String, ByRef floordata As GetCadFloorData) As Boolean
        For Each fdata In fdatas
            If fdata.pname IsNot Nothing Then


                If fdata.pname = name Then
                    floordata = fdata
                    Return True
                End If
            End If

        Next

        Return False
    End Function

    ''' <summary>
    ''' Hides the category held in c in the active view; a failure to hide is swallowed, but the
    ''' transaction is still committed.
    ''' </summary>
    Public Sub HideTc()


        Dim t As New Transaction(m_app.ActiveUIDocument.Document, "hide")
        t.Start()

        Try
            c.Visible(m_app.ActiveUIDocument.Document.ActiveView) = False

        Catch ex As Exception
        End Try
        t.Commit()

    End Sub

    ''' <summary>
    ''' Matches a floor against every labelled row and applies each match through FindSameNameType,
    ''' so a later matching row in floordataList overrides an earlier one. Returns True when at
    ''' least one row matched.
    ''' </summary>
    Public Function bChange(ByRef floor As Element, floorDatas As List(Of CadFloorData), floorGb As GraphicsBlock) As Boolean
        Dim speeds = False
        For Each FloorData In gfd.floordataList
            If FloorData.pname = "(无标注、无填充板)" Then Continue For '无标注无填充板

            If FloorData.IsHatch Then
                For Each h In FloorData.Hatchs
                    Dim mbr0 = h.CADGra.DblMbr
                    ' A cheap bounding-box test rejects hatches far from the floor before the
                    ' exact overlap is computed.
                    If Not GraphicsMathLib.OverlayClass.IsMbrOver(floorGb.DblMbr, mbr0) Then Continue For

                    If GraphicsMathLib.OverlayClass.IsOverGraphy(floorGb, h.CADGra) Then
                        Dim OverGPData1 As UnionBlock() = Nothing
                        GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, floorGb, h.CADGra, OverGPData1)

                        If OverGPData1 IsNot Nothing AndAlso OverGPData1.Count > 0 Then
                            ' A hatch matches only when the first overlap piece covers more than
                            ' half the floor: overlap 6 m² on a 10 m² floor gives 0.6 and matches,
                            ' 4 m² gives 0.4 and does not.
                            If OverGPData1(0).CalcArea / floorGb.CalcArea > 0.5 Then FindSameNameType(floor, floorDatas, FloorData, speeds)
                        End If

                    End If
                Next
            Else
                For Each pair In FloorData.Texts
                    If pair.Value IsNot Nothing Then
                        '判断是否存在box内
                        Dim lineMbr As MBRDoubleVar = New MBRDoubleVar()

                        ' The box spans both leader lines, and the floor matches when its outline
                        ' overlaps that box.
                        lineMbr.XMin = Math.Min(pair.Value.First.DblMbr.XMin, pair.Value.Last.DblMbr.XMin)
                        lineMbr.YMin = Math.Min(pair.Value.First.DblMbr.YMin, pair.Value.Last.DblMbr.YMin)
                        lineMbr.XMax = Math.Max(pair.Value.First.DblMbr.XMax, pair.Value.Last.DblMbr.XMax)
                        lineMbr.YMax = Math.Max(pair.Value.First.DblMbr.YMax, pair.Value.Last.DblMbr.YMax)

                        Dim bIsOverGraphy As Boolean = GraphicsMathLib.OverlayClass.IsGraphyOverMbr(floorGb, lineMbr)
                        If bIsOverGraphy Then FindSameNameType(floor, floorDatas, FloorData, speeds)
                    Else
                        Dim p = New PointDouble(pair.Key.X, pair.Key.Y)

                        If GraphicsMathLib.OverlayClass.IsPointInGraphy(floorGb, p) Then
                            FindSameNameType(floor, floorDatas, FloorData, speeds)

                        End If
                    End If


                Next
            End If

        Next
        Return speeds
    End Function

    ''' <summary>
    ''' Applies the created type whose name equals the row's name. Settlement labels (names with "+"
    ''' or "-") only set the level offset; other labels change the floor type and set the offset
    ''' only when it is non-zero. Sets IsFind on any match.
    ''' </summary>
    Public Sub FindSameNameType(ByRef floor As Element, floorDatas As List(Of CadFloorData), pData As GetCadFloorData, ByRef IsFind As Boolean)

        For Each categoryData In floorDatas

            If pData.pname = categoryData.floorName Then
                ' An offset of 0.05 becomes 0.05 × 1000 / 304.8 ≈ 0.164 ft above the level.
                If pData.pname.Contains("+") OrElse pData.pname.Contains("-") Then
                    floor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set((categoryData.floorCj * 1000) / 304.8)
                Else
                    floor.ChangeTypeId(categoryData.typeId)
                    If categoryData.floorCj <> 0 Then
                        floor.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).Set((categoryData.floorCj * 1000) / 304.8)
                    End If
                End If
                IsFind = True
            End If
        Next


    End Sub

    ''' <summary>
    ''' Name Revit reports for this external event handler.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "识别生成板"
    End Function

End Class
