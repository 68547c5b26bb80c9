' Turns parking-space outlines into solid filled regions of a type named 车位 in the active plan
' view. The outlines come either from blocks on chosen CAD layers of an imported drawing or from
' the largest face of picked Revit family instances. Button handlers do no model work themselves:
' they pass this form and a numeric code or button type to shared handlers, and the codes 1 to 4
' match the branches of ChangeModel. For each CAD block, AnalyseZL gathers its polylines and arcs
' and GetParkingGra reduces them to one closed polygon, which becomes a CurveLoop. ChangZD
' replaces every 車位 region in the view, while PickBoxChange works only on blocks inside a picked
' box and then deletes older regions whose outline matches a new one edge for edge.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RebarChange
Imports RevitGeometryLib
Imports RevitLibIxreVik

Public Class ParkingChange
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' Set only through Init; PickBoxChange and ChangZD read this ZLCol, while the name list box is
    ''' filled from RevitDwgClass.ZLCol instead.
    ''' </summary>
    Dim ZLCol As Collection, AllLayerCol As Collection
    ''' <summary>
    ''' Must be assigned before ChangeModel code 1 runs, because the pick loop calls Selection on
    ''' it.
    ''' </summary>
    Public uidoc As Autodesk.Revit.UI.UIDocument = Nothing
    Dim CurPickedBox As PickedBox
    ''' <summary>
    ''' Rebuilt from empty on every PickBoxChange or CAD-mode ChangZD run; each entry holds one
    ''' block's polygon, its bounding rectangle, its origin in feet and its source layer.
    ''' </summary>
    Dim BoundingBoxClassList As New List(Of BoundingBoxClass)
    ''' <summary>
    ''' Kept index-for-index in step with the ListParkFamily items, so that removing the selected
    ''' item by index also removes the matching element id.
    ''' </summary>
    Dim ParkingFamilyList As New List(Of ElementId)
    ''' <summary>
    ''' Holds every non-type element of the view as it was when ChangeModel code 3 hid them, so that
    ''' code 2 can show them again when the form closes.
    ''' </summary>
    Dim Alllist As New List(Of Element)

    ''' <summary>
    ''' Identifies this form to the shared interface by the fixed name 车位.
    ''' </summary>
    Public ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "车位"
        End Get
    End Property

    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Load_ListParkingName()
    End Sub

    ''' <summary>
    ''' Rebuilds the layer-name list from the shared collection; when that collection is Nothing the
    ''' list is simply left empty.
    ''' </summary>
    Private Sub Load_ListParkingName()
        ListParkingName.Items.Clear()
        Dim Str As String
        ' Elements of a VB Collection come back as Object, so the For Each variable relies on each
        ' entry being a String.
        If (FuncIxreVik.RevitDwgClass.ZLCol IsNot Nothing) Then
            For Each Str In FuncIxreVik.RevitDwgClass.ZLCol
                ListParkingName.Items.Add(Str)
            Next
        End If
    End Sub

    Private Sub BtnParkFamiGet_Click(sender As Object, e As EventArgs) Handles BtnParkFamiGet.Click '提取 族
        ' The handler needs this form as its target before the event is raised; code 1 is the
        ' repeated element-pick loop in ChangeModel.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub BtnParkFamiDel_Click(sender As Object, e As EventArgs) Handles BtnParkFamiDel.Click 'Revit删除族
        AnalogButton.AnalogButton.SetOk()
        ' With nothing selected, SelectedIndex is -1 and the click does nothing.
        Dim li As Integer = ListParkFamily.SelectedIndex
        If (li < 0) Then
            Return
        End If
        ' Both removals use the same index, because ChangeModel code 1 adds to the list box and to
        ' ParkingFamilyList together.
        ListParkFamily.Items.RemoveAt(li)
        ParkingFamilyList.RemoveAt(li)

        ListParkFamily.Update()
    End Sub

    ''' <summary>
    ''' Empties both parallel lists together so that they keep the same length.
    ''' </summary>
    Private Sub BtnParkFamiClear_Click(sender As Object, e As EventArgs) Handles BtnParkFamiClear.Click
        If (ListParkFamily.Items.Count = 0) Then
            Return
        End If
        ListParkFamily.Items.Clear()
        ParkingFamilyList.Clear()
    End Sub

    ''' <summary>
    ''' Raises the build-all event through the general handler, with no numeric code.
    ''' </summary>
    Private Sub BtnDrawParking_Click(sender As Object, e As EventArgs) Handles BtnDrawParking.Click 'Revit生成
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.CreateRevitParkFami)
    End Sub

    ''' <summary>
    ''' Code 2 shows again the elements that code 3 hid, and only then is the close event raised.
    ''' </summary>
    Private Sub ParkingChange_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.Close)
    End Sub

    ''' <summary>
    ''' Registers this form as the handler's current form before anything else runs, then starts in
    ''' CAD-layer mode.
    ''' </summary>
    Private Sub ParkingChange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FuncIxreVik.PubModule.m_Handler.m_FormType = FormType.ParkingChange
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
        RBCad.Checked = True
        FormReLoad()
    End Sub

    ''' <summary>
    ''' Code 3 checks the view, extracts block layer names from the drawing, and isolates the
    ''' drawing and existing 车位 regions.
    ''' </summary>
    Private Sub BtnParkNameGet_Click(sender As Object, e As EventArgs) Handles BtnParkNameGet.Click '提取 名称
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(3)
    End Sub

    ''' <summary>
    ''' Returns early with no selection; otherwise the shared deleteListBox removes the chosen name
    ''' from the list and from RevitDwgClass.ZLCol.
    ''' </summary>
    Private Sub BtnParkNameDel_Click(sender As Object, e As EventArgs) Handles BtnParkNameDel.Click '删除 名称
        AnalogButton.AnalogButton.SetOk()
        Dim li As Integer = ListParkingName.SelectedIndex
        If (li < 0) Then
            Return
        End If
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListParkingName, FuncIxreVik.RevitDwgClass.ZLCol, EnumButtonType.ClearLayer)
    End Sub

    ''' <summary>
    ''' Same shared routine as the single delete, but with ClearLayerCol, so the whole name
    ''' collection is cleared.
    ''' </summary>
    Private Sub BtnParkNameClear_Click(sender As Object, e As EventArgs) Handles BtnParkNameClear.Click '删除 名称集合
        FuncIxreVik.PubModule.m_Handler.deleteListBox(ListParkingName, FuncIxreVik.RevitDwgClass.ZLCol, EnumButtonType.ClearLayerCol)
    End Sub

    ''' <summary>
    ''' Each radio handler shows its own group box, and when unchecked it checks the other button,
    ''' so exactly one source mode stays active.
    ''' </summary>
    Private Sub RBCad_CheckedChanged(sender As Object, e As EventArgs) Handles RBCad.CheckedChanged
        If (RBCad.Checked = True) Then
            GroupBox5.Visible = True
        Else
            RBfamily.Checked = True
            GroupBox5.Visible = False
        End If
    End Sub

    Private Sub RBfamily_CheckedChanged(sender As Object, e As EventArgs) Handles RBfamily.CheckedChanged
        If (RBfamily.Checked = True) Then
            GroupBox1.Visible = True
        Else
            RBCad.Checked = True
            GroupBox1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Point picks are ignored by this form; only box picks are used.
    ''' </summary>
    Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    ''' <summary>
    ''' Rebuilds regions only for CAD blocks that overlap the picked box, then removes older regions
    ''' that duplicate one of the new ones.
    ''' </summary>
    Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' A box whose diagonal is shorter than 1 unit is treated as a click rather than a drag,
        ' and nothing is done.
        If (ThreeDCalcClass.CalcDistance(pickBox.Max, pickBox.Min) < 1) Then
            Return
        End If
        AnalogButton.AnalogButton.SetOk()
        AnalogButton.AnalogButton.SetOk()
        Dim TotolyZLCurevList As New List(Of CurveLoop)()
        '初始化
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在生成车位")
        ' Checked after the progress display starts, so the display is closed before the message
        ' box and the return.
        If ((ZLCol Is Nothing) = True OrElse ZLCol.Count = 0) Then
            Progress.MarqueeProgress.close()
            TaskDialog.Show("提示", "请先提取车位块图层。")
            Return
        End If

        CurPickedBox = pickBox
        ' The box diagonal is turned into a Line only so that GetGraphyByElem can give its
        ' bounding rectangle in CAD coordinates.
        Dim PickedHls As Line = Line.CreateBound(CurPickedBox.Min, CurPickedBox.Max)
        Dim Mbr As MBRDoubleVar = CADConvertClass.GetGraphyByElem(PickedHls).DblMbr
        ' Five points, the first repeated at the end, make a closed rectangle that blocks are
        ' tested against for overlap.
        Dim BoxObj As GraphicsBlock = LayerObjectClass.ConstructGraphy1({New PointDouble(Mbr.XMin, Mbr.YMin), New PointDouble(Mbr.XMin, Mbr.YMax),
                    New PointDouble(Mbr.XMax, Mbr.YMax), New PointDouble(Mbr.XMax, Mbr.YMin), New PointDouble(Mbr.XMin, Mbr.YMin)})

        BoundingBoxClassList.Clear()
        ' Existing regions in the box are collected before any new region is created, so the
        ' duplicate check later never matches a region made in this run.
        Dim eleGraDic As Dictionary(Of ElementId, GraphicsBlock) = GetAreaDic(Mbr, "车位")
        ' VB Collections are 1-based, so the loop runs from 1 to Count.
        For Index As Integer = 1 To ZLCol.Count
            Dim CadLayerName As String = ZLCol(Index)
            ' Layers that have no recorded block objects are skipped.
            If (RevitDwgClass.AllBlockLayerCol.Contains(CadLayerName) = False OrElse RevitDwgClass.AllBlockLayerCol(CadLayerName) Is Nothing) Then
                Continue For
            End If
            Dim BlockObjsColList As List(Of Collection) = Nothing
            BlockObjsColList = RevitDwgClass.AllBlockLayerCol(CadLayerName)
            If (BlockObjsColList Is Nothing OrElse BlockObjsColList.Count = 0) Then
                Continue For
            End If
            ' Each entry of the list is one block's set of drawing objects, and each becomes at
            ' most one parking polygon.
            For ii As Integer = 0 To BlockObjsColList.Count - 1
                Dim BlockObjs As New Collection

                BlockObjs = BlockObjsColList(ii)
                Dim Objs() As GraphicsBlock = Nothing
                ' Each object is converted to a graphics block; AnalyseZL keeps only polylines and
                ' arcs and appends them to Objs.
                For jj As Integer = 1 To BlockObjs.Count
                    Dim item As GraphicsBlock = CADConvertClass.GetGraphyByElem(BlockObjs(jj))
                    AnalyseZL(item, Objs)
                Next
                Try
                    ' Errors in polygon building, including a block with no polylines or arcs, are
                    ' caught below, so that block is skipped and the loop goes on.
                    Dim UnionObj As GraphicsBlock = GetParkingGra(Objs)
                    If (UnionObj Is Nothing) Then
                        Continue For
                    End If
                    Dim AreaObjMbr As MBRDoubleVar = Nothing
                    AreaObjMbr = OverlayClass.GetMbrByAreaObj(UnionObj)
                    ' Only polygons that overlap the pick rectangle are kept.
                    If (OverlayClass.IsOverGraphy(BoxObj, UnionObj) = True) Then
                        Dim OriPt As PointDouble = ComponentMath.GetOriginPtByMbr(AreaObjMbr)
                        Dim bb As New BoundingBoxClass
                        ' CAD coordinates are in millimetres and Revit works in feet; at 304.8 mm
                        ' per foot, a point at X = 6096 becomes 20 feet.
                        bb.Origt = New XYZ(OriPt.X / 304.8, OriPt.Y / 304.8, 0)
                        bb.Mbr = AreaObjMbr
                        bb.Union = UnionObj
                        bb.LayerName = CadLayerName
                        BoundingBoxClassList.Add(bb)
                    End If
                Catch ex As Exception

                End Try
            Next
        Next
        ' The second argument 0 is the height passed to TurnCurveloop for each polygon's loop.
        For Each item As BoundingBoxClass In BoundingBoxClassList
            Dim Curvyl As CurveLoop = PublicMethod.TurnCurveloop(item.Union, 0)
            TotolyZLCurevList.Add(Curvyl)
        Next
        Dim RevitZLList As New List(Of Element)
        ' One Transaction object is reused: each region gets its own Start and Commit, so a
        ' failing loop rolls back only its own region.
        Dim Tr As Transaction
        Tr = New Transaction(m_doc)
        For Each item As CurveLoop In TotolyZLCurevList
            Try
                Tr.Start("生成车位")
                ' The type list and the solid fill pattern are looked up again on each pass; if
                ' the model has no filled region type or no pattern whose name contains 实体填充, the
                ' whole run stops.
                Dim FilledRegionTypeList As List(Of FilledRegionType) = New FilteredElementCollector(m_doc).OfClass(GetType(FilledRegionType)).Select(Function(x) DirectCast(x, FilledRegionType)).ToList()
                Dim solidFill As Element = New FilteredElementCollector(m_doc).OfClass(GetType(FillPatternElement)).FirstOrDefault(Function(x) x.Name.Contains("实体填充"))
                If (FilledRegionTypeList.Count = 0) Then
                    Tr.RollBack()
                    Progress.MarqueeProgress.close()
                    Return
                End If
                If (solidFill Is Nothing) Then
                    Tr.RollBack()
                    Progress.MarqueeProgress.close()
                    Return
                End If
                ' On the first pass the 车位 type is made by duplicating the first filled region
                ' type; once that transaction commits, later passes find it by name.
                Dim parkingRegionType As FilledRegionType = FilledRegionTypeList.FirstOrDefault(Function(x) x.Name.Equals("车位"))
                If (parkingRegionType Is Nothing) Then
                    parkingRegionType = FilledRegionTypeList(0).Duplicate("车位")
                    FilledRegionTypeList.Add(parkingRegionType)
                End If
                ' Falls back to 前景填充样式 when no 填充样式 parameter exists.
                Dim fillParameter As Parameter = parkingRegionType.LookupParameter("填充样式")
                If (fillParameter Is Nothing) Then
                    fillParameter = parkingRegionType.LookupParameter("前景填充样式")
                End If
                If fillParameter IsNot Nothing Then fillParameter.[Set](solidFill.Id)

                ' Both 背景 and the colour parameter are looked up by name, so the code works
                ' whichever of these names the type exposes.
                If (parkingRegionType.GetParameters("背景").Count > 0) Then
                    parkingRegionType.GetParameters("背景")(0).[Set](1)
                End If

                ' The same integer colour value is written to 颜色, or to 前景图案颜色 when 颜色 is missing.
                If (parkingRegionType.GetParameters("颜色").Count > 0) Then
                    parkingRegionType.GetParameters("颜色")(0).[Set](12632256)
                Else
                    If (parkingRegionType.GetParameters("前景图案颜色").Count > 0) Then
                        parkingRegionType.GetParameters("前景图案颜色")(0).[Set](12632256)
                    End If
                End If
                ' The region is drawn in the active view from the single loop of this pass.
                Dim revitZL As FilledRegion = FilledRegion.Create(m_doc, parkingRegionType.Id, m_doc.ActiveView.Id, New List(Of CurveLoop) From {
                                            item
                                        })
                If (revitZL Is Nothing = False) Then
                    RevitZLList.Add(revitZL)
                End If
                Tr.Commit()
            Catch ex As Exception
                Tr.RollBack()
            End Try
        Next
        ' Deleting duplicates is a separate transaction, started only after every creation
        ' transaction has finished.
        Try
            Tr.Start("删除重叠车位")
            DelSamGraEle(RevitZLList, eleGraDic)
            Tr.Commit()
        Catch ex As Exception
            Tr.RollBack()
        End Try
        Progress.MarqueeProgress.close()
    End Sub

    ''' <summary>
    ''' For each new element, deletes every entry of eleGraDic whose outline has the same number of
    ''' segments, nearly the same total length and matching segment end points; each matched entry
    ''' is also removed from the dictionary.
    ''' </summary>
    Public Shared Sub DelSamGraEle(EleList As List(Of Element), eleGraDic As Dictionary(Of ElementId, GraphicsBlock))
        For Each item As Element In EleList
            Try
                Dim BlportGra As GraphicsBlock = GetElementMaxGra(item)
                If (BlportGra Is Nothing) Then
                    Continue For
                End If
                Dim Index As Integer = 0
                ' Index advances only when no match is found; after a removal the same index
                ' already points at the next entry.
                While Index < eleGraDic.Count
                    ' The dictionary is copied to a list on every pass so that it can be read by
                    ' position, and so that removing an entry is seen at once.
                    Dim kv As KeyValuePair(Of ElementId, GraphicsBlock) = eleGraDic.ToList()(Index)
                    ' Quick rejection by segment count: a 4-segment outline is never compared
                    ' further with a 5-segment one.
                    If (DirectCast(kv.Value, UnionBlock).data.Count <> DirectCast(BlportGra, UnionBlock).data.Count) Then
                        Index += 1
                        Continue While
                    End If
                    ' Total lengths may differ by at most 1 unit; for example 19999.6 against
                    ' 20000.4 passes, but 19998 against 20000 does not.
                    If (Math.Abs(kv.Value.CalcLen() - BlportGra.CalcLen()) > 1) Then
                        Index += 1
                        Continue While
                    End If
                    Dim IsSame As Boolean = True
                    ' Every segment of the new outline must have an equal segment in the existing
                    ' one; a single missing segment ends the comparison as different.
                    For Each Obj As GraphicsBlock In DirectCast(BlportGra, UnionBlock).data
                        Dim Beg As PointDouble, endPt1 As PointDouble
                        Obj.GetBegEndPoint(Beg, endPt1)
                        Dim IsFind As Boolean = False
                        ' The data collection of a UnionBlock is read here from index 1 up to
                        ' Count, in the 1-based Collection style.
                        For s As Integer = 1 To DirectCast(kv.Value, UnionBlock).data.Count
                            Dim Kvobj As GraphicsBlock = DirectCast(DirectCast(kv.Value, UnionBlock).data(s), GraphicsBlock)
                            Dim Beg2 As PointDouble, endPt2 As PointDouble
                            Kvobj.GetBegEndPoint(Beg2, endPt2)
                            ' A segment matches when its end points agree in the same direction or
                            ' in the opposite direction, so edges drawn either way round are
                            ' treated as equal.
                            If (ComponentMath.IsSamePoint(Beg, Beg2) = True AndAlso ComponentMath.IsSamePoint(endPt1, endPt2) = True) Then
                                IsFind = True
                                Exit For
                            End If
                            If (ComponentMath.IsSamePoint(endPt1, Beg2) = True AndAlso ComponentMath.IsSamePoint(Beg, endPt2) = True) Then
                                IsFind = True
                                Exit For
                            End If
                        Next
                        If (IsFind = False) Then
                            IsSame = False
                            Exit For
                        End If
                    Next
                    ' A failed delete is ignored, but the entry is still removed from the
                    ' dictionary so that it is not compared again.
                    If (IsSame = True) Then
                        Try
                            m_doc.Delete(kv.Key)
                        Catch ex As Exception

                        End Try
                        eleGraDic.Remove(kv.Key)
                    Else
                        Index += 1
                    End If

                End While
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Finds one closed outline among a block's polylines and arcs and returns it as an ordered
    ''' polygon, or Nothing when no closed outline can be formed.
    ''' </summary>
    Public Function GetParkingGra(Objs() As GraphicsBlock) As GraphicsBlock
        Dim BoundaryLinesList As New List(Of GraphicsBlock)

        Dim Col As New Collection
        Dim Col_Pick_Line As Collection
        For Each obj As GraphicsBlock In Objs
            Col.Add(obj)
        Next
        '取前10个最长
        Col_Pick_Line = New Collection
        Dim Index As Integer = 0
        ' Sorting by length keeps the 10 longest segments; a block with 14 segments passes indices
        ' 0 to 9, and the 11th item stops the loop.
        For Each item As GraphicsBlock In Objs.ToList().OrderByDescending(Function(x) x.CalcLen).ToList()
            If (Index > 9) Then
                Exit For
            End If
            Col_Pick_Line.Add(item)
            Index += 1
        Next
        ' The first try looks for the largest area only among those longest segments.
        Dim UnionObj As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, Col_Pick_Line)

        ' When the first try finds nothing or a zero area, every segment is used to search for
        ' closed shapes, and the largest one by area is taken.
        If (UnionObj Is Nothing OrElse UnionObj.CalcArea <= 0) Then
            Dim BoundaryLines As New List(Of GraphicsBlock)
            For Each obj As GraphicsBlock In Objs

                BoundaryLines.Add(obj)
            Next
            CADCommGraphyClass.GetMaxClose(BoundaryLines, BoundaryLinesList)
            If (BoundaryLinesList.Count = 0) Then
                Return Nothing
            End If
            UnionObj = BoundaryLinesList.OrderByDescending(Function(x) x.CalcArea).First
        End If
        Dim OrderPts() As PointDouble

        ' The outline's points are put in order and rebuilt as a single polygon, giving the form
        ' that TurnCurveloop and the overlap tests receive.
        LayerObjectClass.UnionTransOrderPs(UnionObj, OrderPts)
        UnionObj = LayerObjectClass.ConstructGraphy1(OrderPts)
        GetParkingGra = UnionObj
    End Function

    ''' <summary>
    ''' Replaces every 车位 region in the active view with new ones built from all CAD blocks on the
    ''' chosen layers, or from the picked family instances; it returns True when it stops early and
    ''' False once it has gone through every loop.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Dim BoundaryLines As New List(Of CurveLoop)(),
            FamInstelist As New List(Of ElementId)()
        '初始化
        Progress.MarqueeProgress.Start()
        Progress.MarqueeProgress.SetTipInfo("正在生成车位")
        ' The CAD mode repeats the PickBoxChange collection steps but has no box filter, so every
        ' block on every chosen layer is used.
        If (RBCad.Checked = True) Then
            If ((ZLCol Is Nothing) = True OrElse ZLCol.Count = 0) Then
                Progress.MarqueeProgress.close()
                TaskDialog.Show("提示", "请先提取车位块图层。")
                Return True
            End If
            BoundingBoxClassList.Clear()
            For Index As Integer = 1 To ZLCol.Count
                Dim CadLayerName As String = ZLCol(Index)
                If (RevitDwgClass.AllBlockLayerCol.Contains(CadLayerName) = False OrElse RevitDwgClass.AllBlockLayerCol(CadLayerName) Is Nothing) Then
                    Continue For
                End If
                Dim BlockObjsColList As List(Of Collection) = Nothing
                BlockObjsColList = RevitDwgClass.AllBlockLayerCol(CadLayerName)
                If (BlockObjsColList Is Nothing OrElse BlockObjsColList.Count = 0) Then
                    Continue For
                End If
                For ii As Integer = 0 To BlockObjsColList.Count - 1
                    Dim BlockObjs As New Collection

                    BlockObjs = BlockObjsColList(ii)
                    Dim Objs() As GraphicsBlock = Nothing
                    For jj As Integer = 1 To BlockObjs.Count
                        Dim item As GraphicsBlock = CADConvertClass.GetGraphyByElem(BlockObjs(jj))
                        AnalyseZL(item, Objs)
                    Next
                    Try
                        Dim UnionObj As GraphicsBlock = GetParkingGra(Objs)
                        If (UnionObj Is Nothing) Then
                            Continue For
                        End If
                        Dim AreaObjMbr As MBRDoubleVar = Nothing
                        AreaObjMbr = OverlayClass.GetMbrByAreaObj(UnionObj)
                        Dim OriPt As PointDouble = ComponentMath.GetOriginPtByMbr(AreaObjMbr)
                        Dim bb As New BoundingBoxClass
                        bb.Origt = New XYZ(OriPt.X / 304.8, OriPt.Y / 304.8, 0)
                        bb.Mbr = AreaObjMbr
                        bb.Union = UnionObj
                        bb.LayerName = CadLayerName
                        BoundingBoxClassList.Add(bb)
                    Catch ex As Exception

                    End Try
                Next
            Next
            For Each item As BoundingBoxClass In BoundingBoxClassList
                Dim Curvyl As CurveLoop = PublicMethod.TurnCurveloop(item.Union, 0)
                BoundaryLines.Add(Curvyl)
            Next
        Else
            ' Family mode with no picked instances stops before anything is deleted.
            If (ParkingFamilyList.Count = 0) Then
                Progress.MarqueeProgress.close()
                Return True
            End If

            ' For each instance, the outer edge loop of its largest planar face becomes the
            ' outline; instances whose faces cannot be read are skipped.
            For Each FamI As ElementId In ParkingFamilyList
                Try
                    Dim insFaceList As List(Of PlanarFace) = PublicMethod.GetAllFaceList(m_doc, m_doc.GetElement(FamI))
                    If (insFaceList.Count = 0) Then
                        Continue For
                    End If
                    Dim insFace As PlanarFace = insFaceList.OrderByDescending(Function(x) x.Area).FirstOrDefault
                    ' Only the first loop of GetEdgesAsCurveLoops is taken from the face.
                    BoundaryLines.Add(insFace.GetEdgesAsCurveLoops()(0))
                Catch ex As Exception

                End Try

            Next
        End If
        '不刷新，先删除已有车位规则的模型线，然后生成新车位

        Dim Tr As Transaction
        Tr = New Transaction(m_doc)
        ' Every 车位 detail element already in the view is found by its type name and deleted before
        ' the new ones are made, so running this twice leaves no duplicates.
        Dim eleList As IList(Of Element) = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_DetailComponents).WhereElementIsNotElementType().ToElements()
        Dim SelectedeleList As List(Of Element) = eleList.Where(Function(x) m_doc.GetElement(x.GetTypeId()).Name = "车位").ToList()
        Try
            ' Each delete has its own Try, so one element that cannot be deleted does not stop the
            ' others or roll back the batch.
            Tr.Start("删除本层车位")
            For Each Id As ElementId In SelectedeleList.Select(Function(x) x.Id).ToList()
                Try
                    m_doc.Delete(Id)
                Catch
                End Try
            Next
            Tr.Commit()
        Catch ex As Exception
            Tr.RollBack()
        End Try
        ' Creation works as in PickBoxChange: one transaction per loop, with the 车位 type made on
        ' the first pass if it is missing.
        For Each item As CurveLoop In BoundaryLines
            Try
                Tr.Start("生成车位")
                Dim FilledRegionTypeList As List(Of FilledRegionType) = New FilteredElementCollector(m_doc).OfClass(GetType(FilledRegionType)).Select(Function(x) DirectCast(x, FilledRegionType)).ToList()
                Dim solidFill As Element = New FilteredElementCollector(m_doc).OfClass(GetType(FillPatternElement)).FirstOrDefault(Function(x) x.Name.Contains("实体填充"))
                If (FilledRegionTypeList.Count = 0) Then
                    Tr.RollBack()
                    Progress.MarqueeProgress.close()
                    Return True
                End If
                If (solidFill Is Nothing) Then
                    Tr.RollBack()
                    Progress.MarqueeProgress.close()
                    Return True
                End If
                Dim parkingRegionType As FilledRegionType = FilledRegionTypeList.FirstOrDefault(Function(x) x.Name.Equals("车位"))
                If (parkingRegionType Is Nothing) Then
                    parkingRegionType = FilledRegionTypeList(0).Duplicate("车位")
                    FilledRegionTypeList.Add(parkingRegionType)
                End If
                Dim fillParameter As Parameter = parkingRegionType.LookupParameter("填充样式")
                If (fillParameter Is Nothing) Then
                    fillParameter = parkingRegionType.LookupParameter("前景填充样式")
                End If
                If fillParameter IsNot Nothing Then fillParameter.[Set](solidFill.Id)

                If (parkingRegionType.GetParameters("背景").Count > 0) Then
                    parkingRegionType.GetParameters("背景")(0).[Set](1)
                End If

                If (parkingRegionType.GetParameters("颜色").Count > 0) Then
                    parkingRegionType.GetParameters("颜色")(0).[Set](12632256)
                Else
                    If (parkingRegionType.GetParameters("前景图案颜色").Count > 0) Then
                        parkingRegionType.GetParameters("前景图案颜色")(0).[Set](12632256)
                    End If
                End If
                Dim revitZL As FilledRegion = FilledRegion.Create(m_doc, parkingRegionType.Id, m_doc.ActiveView.Id, New List(Of CurveLoop) From {
                                            item
                                        })
                ' The new ids are gathered into FamInstelist only inside this method.
                FamInstelist.Add(revitZL.Id)
                Tr.Commit()
            Catch ex As Exception
                Tr.RollBack()
            End Try
        Next

        Progress.MarqueeProgress.close()
        ' Reached after every loop has been tried, even if some of them failed and were rolled
        ' back.
        Return False
    End Function


    ''' <summary>
    ''' Maps each detail element in the active view whose type is named pName to the outline of its
    ''' largest face; with a rectangle given, only outlines that overlap it are kept.
    ''' </summary>
    Public Shared Function GetAreaDic(boxmbr As MBRDoubleVar, Optional pName As String = "车位") As Dictionary(Of ElementId, GraphicsBlock)
        Dim SelectedNameEleList As List(Of Element) = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_DetailComponents).WhereElementIsNotElementType().ToElements().
            Where(Function(x) m_doc.GetElement(x.GetTypeId()).Name = pName).ToList()
        Dim GraDic As New Dictionary(Of ElementId, GraphicsBlock)
        Dim isZJ As Boolean = False
        ' Passing Nothing as the rectangle turns off the overlap test, so every matching element
        ' is returned.
        If (boxmbr Is Nothing) Then
            isZJ = True
        End If

        ' Elements whose faces give no outline are left out of the dictionary.
        For Each room As Element In SelectedNameEleList
            Dim maxGra As GraphicsBlock = GetElementMaxGra(room)
            If (maxGra Is Nothing) Then
                Continue For
            End If
            If (isZJ = True) Then
                GraDic.Add(room.Id, maxGra)
            Else
                ' The overlap test compares the outline in CAD coordinates with the rectangle
                ' built from the pick box.
                If (GraphicsMathLib.OverlayClass.IsGraphyOverMbr(maxGra, boxmbr)) Then
                    GraDic.Add(room.Id, maxGra)
                End If
            End If

        Next

        Return GraDic
    End Function

    ''' <summary>
    ''' Converts an element's largest planar face into CAD graphics and returns its largest-area
    ''' edge loop, so inner loops of the face are not returned.
    ''' </summary>
    Public Shared Function GetElementMaxGra(ele As Element) As GraphicsBlock
        Dim ParkingCurve As New List(Of CurveLoop)
        Dim AreaFaceList As List(Of PlanarFace) = PublicMethod.GetAllFaceList(m_doc, ele)
        If (AreaFaceList.Count = 0) Then
            Return Nothing
        End If
        ' The face with the greatest area is chosen first, and only its loops are converted.
        Dim InsFace As PlanarFace = AreaFaceList.OrderByDescending(Function(x) x.Area).FirstOrDefault()
        ParkingCurve.AddRange(InsFace.GetEdgesAsCurveLoops())
        Dim ParkingGraList As New List(Of GraphicsBlock)
        ' Each edge is converted to a line or arc and appended by growing the array one slot at a
        ' time, and each loop then becomes one graphics block.
        For Each edgeLoop As CurveLoop In ParkingCurve
            Dim Objs() As GraphicsBlock = Nothing
            For Each edgeCurve As Curve In edgeLoop
                Dim tmpObj As GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(edgeCurve)
                If (Objs Is Nothing) Then
                    ReDim Objs(0)
                Else
                    ReDim Preserve Objs(Objs.Length)
                End If
                Objs(Objs.Length - 1) = tmpObj
            Next
            Dim ParkingGra As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(Objs)
            ParkingGraList.Add(ParkingGra)
        Next
        Dim MaxIndex As Integer = -1
        Dim ObjMaxArea As Double = Double.MinValue
        ' Starting from Double.MinValue, any area is larger than the start value, so the first
        ' loop is always taken and a larger one replaces it.
        For index As Integer = 0 To ParkingGraList.Count - 1
            Dim tmpObj As GraphicsBlock = ParkingGraList(index)
            If (tmpObj.CalcArea > ObjMaxArea) Then
                MaxIndex = index
                ObjMaxArea = tmpObj.CalcArea
            End If
        Next
        ' MaxIndex is the position of the largest-area loop in ParkingGraList.
        Dim UnionObj As GraphicsBlock = ParkingGraList(MaxIndex)
        Return UnionObj
    End Function

    ''' <summary>
    ''' Appends polylines and arcs to Objs and drops every other graphics type; Objs stays Nothing
    ''' if the block has neither.
    ''' </summary>
    Private Sub AnalyseZL(obj As GraphicsBlock, ByRef Objs() As GraphicsBlock)
        If (TypeOf obj Is PolyLineBlock) Then
            If (Objs Is Nothing) Then
                ReDim Objs(0)
            Else
                ' ReDim Preserve with the old Length as the new upper bound adds one slot: an
                ' array of 3 becomes 4, and the new item goes at index 3.
                ReDim Preserve Objs(Objs.Length)
            End If
            Objs(Objs.Length - 1) = obj
        ElseIf (TypeOf obj Is ArcBlock) Then
            If (Objs Is Nothing) Then
                ReDim Objs(0)
            Else
                ReDim Preserve Objs(Objs.Length)
            End If
            Objs(Objs.Length - 1) = obj
        End If
    End Sub

    ''' <summary>
    ''' Runs the Revit-side work for the numeric codes that this form raises: 1 picks family
    ''' instances, 2 shows hidden elements again, 3 prepares the view and extracts layers, and 4
    ''' switches drawing and layer visibility.
    ''' </summary>
    Sub ChangeModel(ByVal obj As Object) Implements IModelChangeUpdata.ChangeModel
        Dim BtnIndex As Integer = CInt(obj)
        If (BtnIndex = 1) Then
' The label lets the code jump back so the user can pick one instance after another until the pick
' is cancelled.
Repick:
            Dim pickedRef As Reference = Nothing
            Dim ProcMain As IntPtr = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            If (m_doc.ActiveView.ViewType = Autodesk.Revit.DB.ViewType.ThreeD) Then
                MsgBox("三维视图无法绘制尺寸标注！", vbInformation, "提示")
                Return
            End If
            Try
                ' Cancelling the pick throws; the exception is caught, pickedRef stays Nothing,
                ' and the loop ends at the check below.
                pickedRef = uidoc.Selection.PickObject(ObjectType.Element, "请选择车位实例")
            Catch ex As Exception
            End Try
            If (pickedRef Is Nothing) Then
                Return
            End If
            ' The element id and its name are added together, keeping ParkingFamilyList and
            ' ListParkFamily in the same order.
            Me.ParkingFamilyList.Add(pickedRef.ElementId)
            ListParkFamily.Items.Add(m_doc.GetElement(pickedRef.ElementId).Name)
            GoTo Repick
        ElseIf (BtnIndex = 2) Then
            ' Shows again each element that code 3 hid, one at a time, so that an element which
            ' cannot be unhidden does not stop the rest.
            Dim tx As New Transaction(m_doc, "SetView")
            Try
                tx.Start()
                For Each id As ElementId In Alllist.Select(Function(x) x.Id).ToList()
                    Try
                        m_doc.ActiveView.UnhideElements(New List(Of ElementId)({id}))
                    Catch ex As Exception

                    End Try
                Next
                tx.Commit()
            Catch ex As Exception
                tx.RollBack()
            End Try
        ElseIf (BtnIndex = 3) Then
            ' Goes on only in a plan view that has a level; IsViewChange returns False in any
            ' other view.
            If (IsViewChange(m_doc.ActiveView) = False) Then
                Return
            End If
            '从三维过来的视图需要提取图层
            While (True)
                Try
                    ' TiQuBlock is called again and again, reloading the name list after each
                    ' success, until it returns False or throws.
                    If (TiQuBlock(FuncIxreVik.RevitDwgClass.ZLCol) = True) Then
                        FormReLoad()
                    Else
                        Exit While
                    End If
                Catch ex As Exception
                    Exit While
                End Try
            End While

            ' Lists existing 车位 regions and imported CAD instances before the view is changed, so
            ' that they can be shown again after everything is hidden.
            Dim eleList As IList(Of Element) = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfCategory(BuiltInCategory.OST_DetailComponents).WhereElementIsNotElementType().ToElements()
            Dim SelectedeleList As List(Of Element) = eleList.Where(Function(x) m_doc.GetElement(x.GetTypeId()).Name = "车位").ToList()
            Dim CadEleList As IList(Of Element) = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).OfClass(GetType(ImportInstance)).ToElements()
            ' Every non-type element in the view is saved here, so code 2 can show exactly this
            ' set again when the form closes.
            Alllist = New FilteredElementCollector(m_doc, m_doc.ActiveView.Id).WhereElementIsNotElementType().ToList()
            Dim tx As New Transaction(m_doc, "SetView")
            Try
                tx.Start()
                ' Every element is hidden one by one with its own Try, and then only the 车位
                ' regions and CAD imports are shown again.
                For Each id As ElementId In Alllist.Select(Function(x) x.Id).ToList()
                    Try
                        m_doc.ActiveView.HideElements(New List(Of ElementId)({id}))
                    Catch ex As Exception

                    End Try
                Next
                If (SelectedeleList.Count > 0) Then
                    m_doc.ActiveView.UnhideElements(SelectedeleList.Select(Function(x) x.Id).ToList())
                End If
                If (CadEleList.Count > 0) Then
                    m_doc.ActiveView.UnhideElements(CadEleList.Select(Function(x) x.Id).ToList())
                End If
                tx.Commit()
            Catch ex As Exception
                tx.RollBack()
            End Try
            ' Called after the view transaction has committed.
            PublicMethod.LayerVisibleAndTagCreate(2, True, False, Nothing, Nothing)
        ElseIf (BtnIndex = 4) Then
            ' With cbShow checked, the whole drawing is hidden first and then the selected layers
            ' are made visible; unchecked, the whole drawing is shown.
            Dim tx As New Transaction(m_doc, "visible layer")
            Try
                tx.Start()
                If (cbShow.Checked = True) Then
                    RevitDwgClass.SetSelectedDwgVisible(False)
                    CADConvertEventHandler.SetSelectedLayerVisible(True)
                Else
                    RevitDwgClass.SetSelectedDwgVisible(True)
                End If
            Catch ex As Exception
            Finally
                ' The commit is in Finally, so it runs even when a visibility call throws.
                tx.Commit()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' RevitCPUClass.CheckViewPlan is called for every view type, and True is returned only for a
    ''' plan view that has a generating level.
    ''' </summary>
    Public Function IsViewChange(ByVal curView As View) As Boolean
        Dim revit As UIApplication = commandData.Application
        If TypeOf curView Is View3D Then
            RevitCPUClass.CheckViewPlan(revit, m_doc)
            Return False
        ElseIf TypeOf curView Is ViewPlan Then
            RevitCPUClass.CheckViewPlan(revit, m_doc)
            ' A plan view without a level is refused just like a non-plan view.
            Dim genLevel As Level = curView.GenLevel
            If genLevel Is Nothing Then Return False

            Return True
        Else
            RevitCPUClass.CheckViewPlan(revit, m_doc)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes the drawing visible with the layers in col hidden, asks RevitDwgClass.TiquBlock for
    ''' blocks, and then shows only the selected layers again.
    ''' </summary>
    Private Function TiQuBlock(ByRef col As Collection) As Boolean
        Dim tx As Transaction = New Transaction(m_doc, "Import CAD")
        Try
            tx.Start()
            ' The visibility change has to be committed before TiquBlock runs, which is why it
            ' uses its own transaction that commits in Finally.
            RevitDwgClass.SetSelectedDwgVisible(True)
            CADConvertEventHandler.SetSelectedLayerVisible(col, False)
        Catch
        Finally
            tx.Commit()
        End Try
        ' A Nothing result ends the extraction: the method returns False and the caller's While
        ' loop stops.
        Dim maxP As XYZ = RevitDwgClass.TiquBlock(col, True, Nothing, True)
        If (maxP Is Nothing) Then
            Return False
        End If
        Try
            tx.Start()
            RevitDwgClass.SetSelectedDwgVisible(False)
            CADConvertEventHandler.SetSelectedLayerVisible(True)
        Catch
        Finally
            tx.Commit()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Only ZLCol and AllLayerCol are kept; ZFCol and MCDCol are accepted but not stored.
    ''' </summary>
    Sub Init(ZFCol As Collection, ByVal ZLCol As Collection, MCDCol As Collection, AllLayerCol As Collection)
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    Private Sub btnPickChange_Click(sender As Object, e As EventArgs) Handles btnPickChange.Click '框选
        ' Raises the box-pick event type; PickBoxChange is the method here that handles a picked
        ' box.
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.CreateRevitParkFamibac)
    End Sub

    ''' <summary>
    ''' Code 4 reads cbShow.Checked inside ChangeModel, so the new checkbox state is applied on the
    ''' Revit side.
    ''' </summary>
    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        AnalogButton.AnalogButton.SetOk()
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(4)
    End Sub
End Class
