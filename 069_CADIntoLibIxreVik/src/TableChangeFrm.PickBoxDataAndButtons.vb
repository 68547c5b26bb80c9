' Turns a rectangle picked in the active Revit view into table cells and handles the form's
' buttons for editing the extracted rebar table. Graphics come either from the layer objects
' already held in AllLayerCol or, when that is empty, from detail components, annotations, lines
' and text notes in the active view. They are filtered against the picked box, duplicate texts are
' dropped, and the lines and texts go to ComTableServer, which builds the cells. The add and copy
' buttons put rows into TableRebarDataList, rebind it to grddestData, and find the new row again
' in GridView1 by a TagId taken from the rising indexID counter. DataClear empties the shared
' lists and collections, which is why closing the form saves the current table type before
' clearing.
Imports Autodesk.Revit.UI.Selection
Imports RebarChange
Imports Autodesk.Revit.DB
Imports FuncIxreVik
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports DevExpress.XtraGrid
Imports DevExpress.Utils

Imports Newtonsoft.Json.Linq
Imports Microsoft.Web.WebView2.Core

Imports CadLib
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports ProjectXmlAndImge
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib


Imports SqlDbOperating

Imports GJComponent
Imports Sql
Imports ElevationLib


Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace, IModelChangeUpdata


    ''' <summary>
    ''' Builds the cells in two passes. The first pass collects candidate objects into colblk. The
    ''' second pass converts each one to a CadLib graphic, keeps only those whose bounding rectangle
    ''' overlaps the pick box, and splits them into polylines and texts for ComTableServer.
    ''' </summary>
    Private Function PickBoxData(pickBox As Autodesk.Revit.UI.Selection.PickedBox) As List(Of Cell)
        Dim listTextNotes As New List(Of CadLib.TextObjectBlock)
        Dim listPolyLines As New List(Of CadLib.PolyLineBlock)

        ' A line from the box's Min corner to its Max corner has the same bounding rectangle as
        ' the picked box, so mbrBox holds the pick area in CadLib form for the overlap test
        ' further down.
        Dim tmpLine As Line = Line.CreateBound(pickBox.Min, pickBox.Max)
        Dim SrcBox As CadLib.PointDouble() = CADConvertClass.GetGraphyByElem(tmpLine).PtArr
        Dim mbrBox As CadLib.MBRDoubleVar = CADConvertClass.GetGraphyByElem(tmpLine).DblMbr

        Dim colblk As New Collection

        '遍历所有的图层，收集所有元素
        If AllLayerCol IsNot Nothing AndAlso AllLayerCol.Count > 0 Then
            ' Layer objects are copied over as they are, without a view or box check here; the
            ' overlap test in the second pass is the only filter they get.
            For Each col As Collection In AllLayerCol
                For Each calem As Object In col
                    colblk.Add(calem)
                Next
            Next
        Else
            Dim allele As New List(Of Element)
            ' All four collectors are limited to the active view, so elements in other views are
            ' never read.
            allele.AddRange(New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_DetailComponents).ToList())
            allele.AddRange(New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_GenericAnnotation).ToList())
            allele.AddRange(New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_Lines).ToList())
            allele.AddRange(New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(TextNote)).OfCategory(BuiltInCategory.OST_TextNotes).ToList())

            For Each elem As Element In allele
                ' The bounding box is taken in the element's owner view, and the same box supplies
                ' the overlap rectangle and the text width and height below.
                Dim elembox As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                Dim cadbox As New MBRDoubleVar
                cadbox = RevitTransCadGraphy.GetMbrByBoundingBox(elembox)

                Dim pickbox1 As New MBRDoubleVar
                ' Pick coordinates are in feet and are multiplied by 304.8, the number of
                ' millimetres in a foot, before comparing with cadbox. For example, a Max.X of 2.0
                ' ft becomes 609.6.
                pickbox1.XMax = pickBox.Max.X * 304.8
                pickbox1.YMax = pickBox.Max.Y * 304.8
                pickbox1.XMin = pickBox.Min.X * 304.8
                pickbox1.YMin = pickBox.Min.Y * 304.8

                If Not GraphicsMathLib.OverlayClass.IsMbrOver(cadbox, pickbox1) Then
                    Continue For
                End If

                ' For annotation symbols the text is read from the "表格内容" parameter and the point
                ' from the element's location point. Width and height are the bounding-box
                ' extents, still in feet.
                If TypeOf elem Is AnnotationSymbol Then
                    Dim txtdata As New CADTextData
                    Dim txtwidth As Double = System.Math.Abs(elembox.Max.X - elembox.Min.X)
                    Dim txtheight As Double = System.Math.Abs(elembox.Max.Y - elembox.Min.Y)
                    Dim txtOriginPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(cadbox)
                    Dim txtPt As XYZ = CType(elem.Location, LocationPoint).Point
                    Dim txtStr As String = RevitLibIxreVik.RevitVersionClass.GetElemParameter(elem, "表格内容").AsString
                    txtdata.Width = txtwidth
                    txtdata.Height = txtheight
                    txtdata.Point = txtPt
                    txtdata.Text = txtStr
                    txtdata.Angle = 0
                    colblk.Add(txtdata)
                ElseIf TypeOf elem Is TextNote Then
                    Dim textsybmol As TextNote = elem
                    Dim txtdata As New CADTextData
                    Dim txtwidth As Double = System.Math.Abs(elembox.Max.X - elembox.Min.X)
                    Dim txtheight As Double = System.Math.Abs(elembox.Max.Y - elembox.Min.Y)
                    Dim txtOriginPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(cadbox)
                    ' For text notes the point is not the note's own location. It is the point
                    ' GetOriginPtByMbr gives for cadbox, divided by 304.8 to return to feet; for
                    ' example, 3048 becomes 10.
                    Dim txtPt As XYZ = New XYZ(txtOriginPt.X / 304.8, txtOriginPt.Y / 304.8, 0)
                    Dim txtStr As String = textsybmol.Text.ToString
                    txtdata.Width = txtwidth
                    txtdata.Height = txtheight
                    txtdata.Point = txtPt
                    txtdata.Text = txtStr
                    txtdata.Angle = 0
                    colblk.Add(txtdata)

                ElseIf TypeOf elem Is FamilyInstance Then
                    Dim feml As FamilyInstance = elem
                    ' A family instance adds no geometry of its own: the edges of its bounding box
                    ' are appended to colblk as lines, so it can act as table border lines.
                    RevitGeometryClass.GetLinesByBoundingBox(elembox, colblk)
                ElseIf TypeOf elem Is DetailLine Then
                    ' Detail lines and model lines add their location curve, cast to Line.
                    colblk.Add(CType(CType(elem.Location, LocationCurve).Curve, Line))
                ElseIf TypeOf elem Is ModelLine Then
                    colblk.Add(CType(CType(elem.Location, LocationCurve).Curve, Line))
                End If
            Next
        End If

        '根据选择范围进行过滤
        For Each cadele As Object In colblk
            ' Objects the converter cannot turn into a graphic come back as Nothing and are
            ' skipped.
            Dim cadgragy As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByGJElem(cadele)
            If cadgragy Is Nothing Then
                Continue For
            End If

            ' Second overlap test, against the pick box built at the top. Layer objects reach this
            ' point unfiltered, so for them this is the only area check.
            If Not GraphicsMathLib.OverlayClass.IsMbrOver(cadgragy.DblMbr, mbrBox) Then
                Continue For
            End If

            If TypeOf cadgragy Is CadLib.PolyLineBlock Then
                listPolyLines.Add(cadgragy)
            ElseIf TypeOf cadgragy Is CadLib.TextObjectBlock Then
                Dim comText As CadLib.TextObjectBlock = cadgragy
                ' The text is passed through CADChangeBase.Replaced before the duplicate check, so
                ' the comparison and the stored text both use the result of that call.
                CADChangeBase.Replaced(comText)
                Dim boolFlag As Boolean = False
                For Each texobj As CadLib.TextObjectBlock In listTextNotes
                    ' Two texts count as duplicates when the strings are equal and both X and Y
                    ' differ by less than 2. For example, "A" at (100, 200) and "A" at (101.5,
                    ' 200.5) keep only the first one seen.
                    If texobj.TextStr = comText.TextStr AndAlso
                       Math.Abs(texobj.X - comText.X) < 2 AndAlso Math.Abs(texobj.Y - comText.Y) < 2 Then
                        boolFlag = True
                    End If
                Next
                If Not boolFlag Then
                    listTextNotes.Add(comText)
                End If
            End If
        Next

        ' ComTableServer receives every kept polyline and text, and its GetAllTextCells is the
        ' method's result.
        Dim comTableServer As New ComTableServer(GraphicsMathLib.PubModule.CadObj, listPolyLines, listTextNotes)
        Dim listCell As List(Of Cell) = comTableServer.GetAllTextCells

        Return listCell
    End Function

    ''' <summary>
    ''' Treats MBR.XMax and MBR.YMax as the text's width and height. It builds a rectangle from the
    ''' insertion point rotated by Angle, then moves X and Y to the point GetOriginPtByMbr gives for
    ''' that rectangle's bounds.
    ''' </summary>
    Private Sub ChangeTextPtToCenter(ByRef comtext As CadLib.TextObjectBlock)
        Dim w As Double = comtext.MBR.XMax
        Dim h As Double = comtext.MBR.YMax

        ' Five points with the last equal to the first give a closed outline. At angle 0 with
        ' width 10 and height 4 from (0, 0), the corners are (0, 0), (10, 0), (10, 4) and (0, 4),
        ' provided GetExtendPt steps along the angle.
        Dim arr(4) As CadLib.PointDouble
        arr(0) = New CadLib.PointDouble(comtext.X, comtext.Y)
        arr(1) = GraphicsMathLib.ComponentMath.GetExtendPt(arr(0), comtext.Angle, w)
        arr(2) = GraphicsMathLib.ComponentMath.GetExtendPt(arr(1), comtext.Angle + 90, h)
        arr(3) = GraphicsMathLib.ComponentMath.GetExtendPt(arr(0), comtext.Angle + 90, h)
        arr(4) = arr(0)
        Dim block As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(arr)
        ' If no graphic can be built from the outline, the text keeps its original position.
        If block Is Nothing Then
            Return
        End If

        Dim cenpt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(block.DblMbr)
        comtext.X = cenpt.X
        comtext.Y = cenpt.Y
    End Sub

    ''' <summary>
    ''' Builds a lookup from each alias to its header. Entry i of RegularColumnValues is a
    ''' comma-separated list of aliases, and each alias is added as a key whose value is
    ''' ColumnHeaders(i). For example, {"A,B"} with {"H"} gives A→H and B→H. ColumnHeaders must have
    ''' at least as many entries as RegularColumnValues. Collection.Add throws if the same alias
    ''' appears twice.
    ''' </summary>
    Private Sub InitData(RegularColumnValues As String(), ColumnHeaders As String(), ByRef Col As Collection)
        Col = New Collection
        Dim i As Integer
        For i = 0 To RegularColumnValues.Length - 1
            Dim ColumnValue As String = RegularColumnValues(i)
            Dim ColumnValues As String() = ColumnValue.Split(",")
            Dim y As Integer
            For y = 0 To ColumnValues.Length - 1
                Col.Add(ColumnHeaders(i), ColumnValues(y))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Maps grid column indexes to headers. Every cell in columns 2 and above is stripped of spaces
    ''' and looked up among the aliases; the first match in a column fixes that column's header. The
    ''' result is keyed by the column index as a string. Collection key lookup is case-insensitive.
    ''' </summary>
    Private Sub GetHeaderColumn(RegularColumnValues As String(),
                                ColumnHeaders As String(),
                                 grd As DataGridView,
                                 ByRef HeaderCol As Collection)
        Dim col As Collection = New Collection()
        HeaderCol = New Collection()
        InitData(RegularColumnValues, ColumnHeaders, col)
        Dim columnValue As String = ""

        For iCount As Integer = 2 To grd.ColumnCount - 1
            For rowI As Integer = 0 To grd.RowCount - 1
                If grd.Rows(rowI).Cells(iCount).Value Is Nothing Then
                    Continue For
                End If
                columnValue = grd.Rows(rowI).Cells(iCount).Value.ToString()
                columnValue = columnValue.Replace(" ", "")
                If col.Contains(columnValue) Then
                    ' Once a column has a header, further matching cells in it are skipped, so the
                    ' topmost match wins.
                    If (HeaderCol.Contains(iCount.ToString())) Then
                        Continue For
                    End If
                    HeaderCol.Add(col(columnValue), iCount.ToString())
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' SelectIndex and SetDataBySQL must run before DataClear, while ComboBoxLX still shows the
    ''' chosen table type; after that the exit event is raised.
    ''' </summary>
    Private Sub TableChangeForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        SelectIndex = ComboBoxLX.SelectedIndex
        SetDataBySQL(ComboBoxLX.Text)
        DataClear()
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.ExitRebarTableServerFuns)
    End Sub

    ''' <summary>
    ''' Keeps a single search-and-replace window. It is found by name among the open forms; an
    ''' existing one is brought to the front and restored, and a new one is bound to GridView1 and
    ''' owned by this form.
    ''' </summary>
    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        Dim srf As Form = System.Windows.Forms.Application.OpenForms("SearchAndReplaceForm")
        If (srf Is Nothing OrElse srf.IsDisposed) Then
            Dim frm As New SearchAndReplaceForm()
            frm.gridViewControl = GridView1
            frm.Init()
            Dim revit As Process = Process.GetCurrentProcess()
            Dim f = revit.MainWindowHandle
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.Show(Me)
        Else
            srf.Activate()
            srf.WindowState = FormWindowState.Normal
        End If

    End Sub

    ''' <summary>
    ''' Its only action is to raise the CustomModelToRebar event through the shared handler.
    ''' </summary>
    Private Sub btnChange_Click(sender As Object, e As EventArgs)
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.CustomModelToRebar)

    End Sub

    ''' <summary>
    ''' The form is minimised first so the Revit view is free for the area pick that the AreaChoose
    ''' event starts.
    ''' </summary>
    Private Sub btnAreaAdd_Click(sender As Object, e As EventArgs) Handles btnAreaAdd.Click
        Me.WindowState = FormWindowState.Minimized
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.AreaChoose)
    End Sub
    ''' <summary>
    ''' Appends an empty row of the kind that matches the combo text: column rebar ("柱钢筋表") or beam
    ''' rebar ("梁钢筋表"). Any other text adds nothing.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs)
        Dim rebarTableData As RebarTableDataClass = New RebarTableDataClass()
        Select Case ComboBoxLX.Text
            Case "柱钢筋表"
                Dim poleRebarTableData As PoleRebarTableDataClass = New PoleRebarTableDataClass(m_doc, rebarTableData)
                If poleRebarTableData Is Nothing Then
                    Return
                End If
                ' Each new row gets the next indexID as its TagId. The grid's row order can differ
                ' from the list order, so the row is found again by TagId rather than by position.
                indexID += 1
                poleRebarTableData.TagId = CStr(indexID)
                TableRebarDataList.Add(poleRebarTableData)
                ' Setting DataSource to Nothing before reassigning the same list makes the grid
                ' rebind and show the added item.
                grddestData.DataSource = Nothing
                grddestData.DataSource = TableRebarDataList

                ' Scans the grid rows for the new TagId, then focuses and selects that row.
                For rowInt As Integer = 0 To GridView1.RowCount - 1
                    Dim data As PoleRebarTableDataClass
                    data = GridView1.GetRow(rowInt)
                    If data Is Nothing Then
                        Continue For
                    End If
                    If data.TagId = CStr(indexID) Then
                        GridView1.ClearSelection()
                        GridView1.FocusedRowHandle = rowInt
                        GridView1.SelectRow(rowInt)
                        GridView1.RefreshData()
                        Exit For
                    End If
                Next

            ' Same steps as the column case, with the beam row type.
            Case "梁钢筋表"
                Dim beamRebarTableData As BeamRebarTableDataClass = New BeamRebarTableDataClass(m_doc, rebarTableData)
                If beamRebarTableData Is Nothing Then
                    Return
                End If
                indexID += 1
                beamRebarTableData.TagId = CStr(indexID)
                TableRebarDataList.Add(beamRebarTableData)
                grddestData.DataSource = Nothing
                grddestData.DataSource = TableRebarDataList

                For rowInt As Integer = 0 To GridView1.RowCount - 1
                    Dim data As BeamRebarTableDataClass
                    data = GridView1.GetRow(rowInt)
                    If data Is Nothing Then
                        Continue For
                    End If
                    If data.TagId = CStr(indexID) Then
                        GridView1.ClearSelection()
                        GridView1.FocusedRowHandle = rowInt
                        GridView1.SelectRow(rowInt)
                        GridView1.RefreshData()
                        Exit For
                    End If
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Asks for confirmation unless NoDialog is set. If the user confirms, the dialog's NoDialog
    ''' choice is stored so later clears can skip the question; cancelling leaves all data as it is.
    ''' </summary>
    Private Sub btnAllClear_Click(sender As Object, e As EventArgs)
        If Not NoDialog Then
            Dim frm As New MsgBoxForm()
            frm.Init("是否清空'提取结果’和‘识别结果’中的数据?")
            If frm.ShowDialog = DialogResult.OK Then
                NoDialog = frm.NoDialog
            Else
                Return
            End If
        End If

        DataClear()
    End Sub

    ''' <summary>
    ''' Empties every shared list and collection. Because AllLayerCol is emptied too, the next
    ''' PickBoxData reads elements from the active view instead of layer objects.
    ''' </summary>
    Private Sub DataClear()
        TableRebarDataList.Clear()
        grdSrcData.Columns.Clear()
        grddestData.DataSource = Nothing
        ListCells.Clear()
        Xtable.Clear()
        Ytable.Clear()
        rowIndexList.Clear()
        AllLayerCol.Clear()
    End Sub

    ''' <summary>
    ''' Deletes only when a visible column and a valid row are focused. Focus is then put back on
    ''' the same handle, so the row that moved up into that place becomes focused.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs)
        If (GridView1.FocusedColumn IsNot Nothing) AndAlso (GridView1.FocusedColumn.VisibleIndex >= 0) AndAlso (GridView1.FocusedRowHandle >= 0) Then
            Dim Index As Integer = GridView1.FocusedRowHandle
            GridView1.DeleteRow(Index)
            GridView1.ClearSelection()
            GridView1.FocusedRowHandle = Index
            GridView1.SelectRow(Index)
            GridView1.RefreshData()
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the upper panel, and the button's arrow shows which way the next click goes.
    ''' </summary>
    Private Sub BtnSlip_Click(sender As Object, e As EventArgs) Handles BtnSlip.Click
        SplitContainer1.Panel1Collapsed = Not SplitContainer1.Panel1Collapsed
        If SplitContainer1.Panel1Collapsed Then
            BtnSlip.Text = "∨"
        Else
            BtnSlip.Text = "∧"
        End If
    End Sub

    ''' <summary>
    ''' Duplicates the focused row. It does nothing unless exactly one row is selected. The fields
    ''' are copied through a RebarTableDataClass into a new row object, which is inserted at the
    ''' focused handle's position in TableRebarDataList, so the copy sits just before the original.
    ''' </summary>
    Private Sub btnCopy_Click(sender As Object, e As EventArgs)
        If (GridView1.FocusedColumn IsNot Nothing) AndAlso (GridView1.FocusedColumn.VisibleIndex >= 0) AndAlso (GridView1.FocusedRowHandle >= 0) Then
            Dim Index As Integer = GridView1.FocusedRowHandle
            Dim SelectRows As Integer() = GridView1.GetSelectedRows
            If SelectRows Is Nothing OrElse SelectRows.Length = 0 OrElse SelectRows.Length > 1 Then
                Return
            End If
            Select Case ComboBoxLX.Text
                Case "柱钢筋表"
                    Dim poleRebarTableData As PoleRebarTableDataClass = GridView1.GetRow(Index)
                    Dim rebarTableData As RebarTableDataClass = New RebarTableDataClass()
                    ' Property names differ between the two classes: LevelStr goes to Level, Floor
                    ' to Floors, RSize to Size and Number to Name.
                    rebarTableData.AngleSteel = poleRebarTableData.AngleSteel
                    rebarTableData.Level = poleRebarTableData.LevelStr
                    rebarTableData.Floors = poleRebarTableData.Floor
                    rebarTableData.ZXSteel = poleRebarTableData.ZXSteel
                    rebarTableData.BCentralTendon = poleRebarTableData.BCentralTendon
                    rebarTableData.HCentralTendon = poleRebarTableData.HCentralTendon
                    rebarTableData.Size = poleRebarTableData.RSize
                    rebarTableData.Hooping = poleRebarTableData.Hooping
                    rebarTableData.Name = poleRebarTableData.Number
                    rebarTableData.TypeSteel = poleRebarTableData.TypeSteel
                    rebarTableData.kernelStrrl = poleRebarTableData.KernelStrrl
                    Dim copyPoleRebarTableData As PoleRebarTableDataClass = New PoleRebarTableDataClass(m_doc, rebarTableData)
                    indexID += 1
                    copyPoleRebarTableData.TagId = CStr(indexID)
                    TableRebarDataList.Insert(Index, copyPoleRebarTableData)
                    grddestData.DataSource = Nothing
                    grddestData.DataSource = TableRebarDataList
                    For rowInt As Integer = 0 To GridView1.RowCount - 1
                        Dim data As PoleRebarTableDataClass
                        data = GridView1.GetRow(rowInt)
                        If data Is Nothing Then
                            Continue For
                        End If
                        If data.TagId = CStr(indexID) Then
                            GridView1.ClearSelection()
                            GridView1.FocusedRowHandle = rowInt
                            GridView1.SelectRow(rowInt)
                            GridView1.RefreshData()
                            Exit For
                        End If
                    Next
                    ' Exits here so the beam case below is never reached for a column table.
                    Exit Sub
                Case "梁钢筋表"
                    Dim beamRebarTableData As BeamRebarTableDataClass = GridView1.GetRow(Index)
                    Dim rebarTableData As RebarTableDataClass = New RebarTableDataClass()
                    ' Beam copy: the same mapping, with the upper, lower, lateral and stretching
                    ' steel fields in place of the column-only fields.
                    rebarTableData.Name = beamRebarTableData.Number
                    rebarTableData.Size = beamRebarTableData.RSize
                    rebarTableData.Level = beamRebarTableData.LevelStr
                    rebarTableData.Floors = beamRebarTableData.Floor
                    rebarTableData.UpperSteel = beamRebarTableData.UpperSteel
                    rebarTableData.LowerSteel = beamRebarTableData.LowerSteel
                    rebarTableData.LateralSteel = beamRebarTableData.LateralSteel
                    rebarTableData.TypeSteel = beamRebarTableData.TypeSteel
                    rebarTableData.StretchingSteel = beamRebarTableData.StretchingSteel
                    rebarTableData.Hooping = beamRebarTableData.Hooping
                    Dim copyBeamRebarTableData As BeamRebarTableDataClass = New BeamRebarTableDataClass(m_doc, rebarTableData)
                    indexID += 1
                    copyBeamRebarTableData.TagId = CStr(indexID)
                    TableRebarDataList.Insert(Index, copyBeamRebarTableData)
                    grddestData.DataSource = Nothing
                    grddestData.DataSource = TableRebarDataList
                    For rowInt As Integer = 0 To GridView1.RowCount - 1
                        Dim data As BeamRebarTableDataClass
                        data = GridView1.GetRow(rowInt)
                        If data Is Nothing Then
                            Continue For
                        End If
                        If data.TagId = CStr(indexID) Then
                            GridView1.ClearSelection()
                            GridView1.FocusedRowHandle = rowInt
                            GridView1.SelectRow(rowInt)
                            GridView1.RefreshData()
                            Exit For
                        End If
                    Next
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads component data for the current table type into CPTProCol and collects pole sort
    ''' information, then opens a single inspection window with the floor list. Its owner is a
    ''' PeltaTia.WindowsHandler window, not this form; an existing window is brought to the front
    ''' and restored instead.
    ''' </summary>
    Private Sub btnInspect_Click(sender As Object, e As EventArgs) Handles btnInspect.Click
        CPTProCol = GetComponentData(ComboBoxLX.Text)
        Dim pibUij As Dictionary(Of String, String()) = GetPoleSortInfo()

        Dim srf As Form = System.Windows.Forms.Application.OpenForms("KindInspectFrm")
        If srf Is Nothing OrElse srf.IsDisposed Then
            Dim KindInspect As KindInspectFrm = New KindInspectFrm()
            KindInspect.Init(floorlist, CPTProCol, pibUij)

            Dim win32 As System.Windows.Forms.IWin32Window = New PeltaTia.WindowsHandler
            KindInspect.Show(win32)
        Else
            srf.Activate()
            srf.WindowState = FormWindowState.Normal
        End If

    End Sub

End Class
