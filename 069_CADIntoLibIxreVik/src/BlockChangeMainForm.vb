' Converts blocks extracted from an imported DWG into Revit family instances, in one of several
' modes picked by FormName, and keeps a per-level history of each conversion. Clicking btnTiqu
' raises external event 1, which runs ChangeModel inside Revit. ChangeModel loops: it clears the
' previous pick, asks for a block layer, rebuilds BoundingBoxClassList from that layer's polylines
' and arcs, and converts it, either directly through BlackChange or through a preview form.
' Results go into dgvHistory, are copied to PHistoryList and saved as JSON in
' DataSaveInDataStorage under a key made of FormName and the level name. The family tree, type
' list and a shared CacheData dictionary hold the family choice between sessions, and annotation
' texts on the ZFCol layers are matched to blocks by distance or by leader lines.
Imports RebarChange
Imports CadLib
Imports Autodesk.Revit.DB
Imports FuncIxreVik
Imports RevitLibIxreVik
Imports GraphicsMathLib
Imports RevitGeometryLib
Imports Autodesk.Revit.UI.Selection
Imports RevitCXConversionLib

''' <summary>
''' Serves both as a settings form and as the IModelChangeUpdata target that the external handler
''' calls back, so all Revit changes made from the UI go through ChangeModel.
''' </summary>
Public Class BlockChangeMainForm
    Implements BaseFormInterFace
    Implements IModelChangeUpdata
    ''' <summary>
    ''' Shared by every instance and keyed by FormName. Each entry holds five strings in a fixed
    ''' order: tree node name, family text, type text, depend-on text and offset. SetCacheData
    ''' writes them when the form closes and GetCacheData reads them on load.
    ''' </summary>
    Public Shared CacheData As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Passed to TiquBlockBySymbolName on each pick. It is then the key that SaveData uses to find
    ''' a history row, and it appears in the confirmation message.
    ''' </summary>
    Private BlockLayerName As String
    ''' <summary>
    ''' Holds one entry per block instance found on the picked layers. GetBoundBoxClassList rebuilds
    ''' it on each pass, and SetDependOnPlace and GetBlockNumber fill in its Z, Number and Id.
    ''' </summary>
    Private BoundingBoxClassList As List(Of BoundingBoxClass)
    ''' <summary>
    ''' Maps type name to symbol for the family currently named in cbtFamily. The conversion indexes
    ''' it with cmbType.Text, so that text must be one of its keys.
    ''' </summary>
    Private FamilySymbolDic As Dictionary(Of String, FamilySymbol)
    ''' <summary>
    ''' Each item holds the model curves drawn as a highlight around one instance. DeleteModelCurve
    ''' removes them from the document.
    ''' </summary>
    Private ModelCurveList As New List(Of ModelCurveArray)
    ''' <summary>
    ''' Taken from cbtFamily in GetFamilyData. Parent nodes are categories and child nodes are
    ''' families, and each child's Name is "Category/Family".
    ''' </summary>
    Private familyTree As TreeView
    Public FormName As String
    ''' <summary>
    ''' Read only on closing, where False lets SetCacheData run.
    ''' </summary>
    Private NonSymbol As Boolean = False
    ''' <summary>
    ''' SetFamilySymbol sets this True, and clears it during a dropdown refresh when cbtFamily
    ''' already names a family that still exists. In that case the tree selection and the type list
    ''' are left untouched.
    ''' </summary>
    Private isUpdateSymbol As Boolean = True
    Public changePreFrm As EquipmentChangePreviewFrm
    ''' <summary>
    ''' Must be called before the form is shown, because Load and GetOptionalFamilySymbol both
    ''' branch on FormName.
    ''' </summary>
    Public Sub Init(ByVal FormName As String, ByVal ZFCol As Collection, ByVal ZLCol As Collection, ByVal AllLayerCol As Collection)
        Me.FormName = FormName
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
        Call GetOptionalFamilySymbol()
    End Sub
    ''' <summary>
    ''' Runs inside the external event. An Integer 1 starts the pick-and-convert loop, any other
    ''' Integer removes the highlight curves (FormClosed raises 2), and a DataGridViewCellEventArgs
    ''' draws highlights for the instances of that history row.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' The same transaction object is started and committed twice, once to show the DWG layers
        ' and once to restore them.
        Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "Import CAD")
        If TypeOf obj Is Integer Then
            If obj = 1 Then
                ' Lets the user convert one block layer after another. The loop ends only when the
                ' pick returns Nothing.
                While True
                    ' Empties ZLCol and the shared RevitDwgClass collections, so the next pick is
                    ' not mixed with the layers of the previous one.
                    Call CleraData()
                    Try
                        tx.Start()
                        Call RevitDwgClass.SetSelectedDwgVisible(True)
                        Call CADConvertEventHandler.SetSelectedLayerVisible(ZLCol, False)
                    Catch ex As Exception
                    Finally
                        ' The commit sits in Finally, so visibility changes made before a failing
                        ' call are still applied before the pick prompt.
                        tx.Commit()
                    End Try
                    ' ZLCol and BlockLayerName are passed in. A Nothing point means no block was
                    ' picked, and the loop then exits to restore visibility.
                    Dim blockPt As XYZ = RevitDwgClass.TiquBlockBySymbolName(ZLCol, True, BlockLayerName, True)
                    If blockPt Is Nothing Then
                        Exit While
                    End If
                    ' A pick that leaves ZLCol empty prompts again without converting anything.
                    If ZLCol.Count = 0 Then Continue While
                    ' Errors from a conversion are swallowed, so one failed layer does not stop
                    ' the loop.
                    Try
                        Call ChangeBlockLayer()
                    Catch ex As Exception
                    End Try
                End While
                ' Runs once after the loop, hiding the DWG again and making all layers visible.
                Try
                    tx.Start()
                    Call RevitDwgClass.SetSelectedDwgVisible(False)
                    Call CADConvertEventHandler.SetSelectedLayerVisible(True)
                Catch ex As Exception
                Finally
                    tx.Commit()
                End Try
            Else
                Call DeleteModelCurve()
            End If
        ElseIf TypeOf obj Is Integer = False AndAlso obj IsNot Nothing AndAlso obj.GetType Is GetType(DataGridViewCellEventArgs) Then
            Dim arg As DataGridViewCellEventArgs = obj
            Call CreateModelLine(arg.RowIndex)
        End If
    End Sub
    ''' <summary>
    ''' Annotation layer names in a 1-based Collection. Position i here lines up with the i-th
    ''' comma-separated entry of txtBZ.
    ''' </summary>
    Private ZFCol As Collection
    ''' <summary>
    ''' Names of the picked block layers. GetBoundBoxClassList resolves them through
    ''' RevitDwgClass.AllBlockLayerCol.
    ''' </summary>
    Private ZLCol As Collection
    ''' <summary>
    ''' Maps a layer name to the Collection of that layer's elements. GetBZ uses it to reach the
    ''' annotation elements.
    ''' </summary>
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Annotation texts keyed by rounded position, which keeps a text from being added twice. Both
    ''' collections live as long as the form, and GetLineGroup removes merged lines from bzLineCol.
    ''' </summary>
    Private bzTextCol As Collection = New Collection
    Private bzLineCol As Collection = New Collection
    '块转化
    Public ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            ClassName = "块转化"
        End Get
    End Property
    ''' <summary>
    ''' Works on the layers of the current pick. In "设备转化" mode with annotation layers chosen it
    ''' numbers the blocks and hands off to a preview form. Otherwise it converts immediately after
    ''' a confirmation and records the result.
    ''' </summary>
    Private Sub ChangeBlockLayer()
        ' The list must exist before SetDependOnPlace can adjust the Z of each origin.
        Call GetBoundBoxClassList()
        Call SetDependOnPlace()
        ' txtBZ is enabled only when at least one annotation layer name is present (see
        ' Load_listzf and txtBZ_TextChanged).
        If txtBZ.Enabled AndAlso FormName = "设备转化" Then
            If BoundingBoxClassList.Count = 0 Then Exit Sub
            ' GetBZ fills bzTextCol and bzLineCol, and GetBlockNumber reads them, so this order is
            ' required.
            Call GetBZ()
            Call GetBlockNumber()
            ' Numbers the blocks 1..n in list order for the preview form.
            For i As Integer = 0 To BoundingBoxClassList.Count - 1
                BoundingBoxClassList(i).Id = i + 1
            Next
            Dim FamilySy As Autodesk.Revit.DB.FamilySymbol
            FamilySy = FamilySymbolDic(cmbType.Text)
            AnalogButton.AnalogButton.SetOk()
            ' The main form hides while the preview form is open. The preview form receives Me so
            ' it can act on this form.
            Me.Visible = False

            changePreFrm = New EquipmentChangePreviewFrm()
            changePreFrm.Init(BoundingBoxClassList, Me, FamilySy)
            Dim mpHandle As IntPtr
            mpHandle = System.Diagnostics.Process.GetCurrentProcess().Handle
            changePreFrm.Show(Control.FromHandle(mpHandle))
        Else
            If BoundingBoxClassList.Count = 0 Then Exit Sub
            ' Shows the block count and layer name. Cancel leaves the document unchanged.
            If MessageBox.Show("确定转化提取的" & BoundingBoxClassList.Count & "个图块(" & BlockLayerName & ")?", "提示", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
                Exit Sub
            End If
            ' The progress bar is ended both on success and in the Catch. The rethrown exception
            ' reaches ChangeModel, which swallows it and continues the loop.
            Dim MarqueeClass As MarqueeProgressClass = New MarqueeProgressClass()
            MarqueeClass.StartProgress("正在转化，请稍等。")
            Try
            Dim starttime As DateTime = Date.Now
            Dim areaCount As Integer = BoundingBoxClassList.Count
            Dim FamilySy As Autodesk.Revit.DB.FamilySymbol
            FamilySy = FamilySymbolDic(cmbType.Text)
            Dim BlockChange As New BlackChange
            ' The dependency choice and the raw offset text go to BlackChange. BlockLayerChange
            ' returns the instances it created, which may be fewer than the areas.
            BlockChange.Init(FormName, cmbDependOn.Text, txbOffset.Text, FamilySy, BoundingBoxClassList)
            Dim ElementList As List(Of FamilyInstance) = BlockChange.BlockLayerChange()
            ' SaveData writes the grid, CacheUIData copies the grid into PHistoryList, and
            ' CacheConfiguationData serializes that list. The later steps depend on the earlier
            ' ones.
            Call SaveData(ElementList)
            Call CacheUIData()
            ' The storage write happens in its own transaction. A failure is rolled back and
            ' reported without undoing the created instances.
            Dim tx As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc, "保存数据")
            Try
                tx.Start()
                Call CacheConfiguationData()
                tx.Commit()
            Catch ex As Exception
                tx.RollBack()
                MsgBox(ex.StackTrace + ex.Message)
            End Try
            ' Clouds are drawn only after the data is saved, and only if the checkbox is ticked.
            Call DrawCloud()

            MarqueeClass.EndProgress()
            Dim endTime As DateTime = Date.Now
            Dim span As TimeSpan = endTime.Subtract(starttime)
            Dim lostText As String = Nothing
            If FormName = "风口转化" Then
                lostText = "请确认对应位置是否有风管。"
            Else
                lostText = "请确认对应位置是否有可依附的构件。"
            End If
            ' Compares the created instances with the extracted areas. For example, 10 areas and 8
            ' instances give a message reporting 2 failures plus the hint that suits the mode.
            If ElementList.Count = areaCount Then
                ' Only hours, minutes and seconds of the span are shown.
                MessageBox.Show("转化成功,共生成" & ElementList.Count.ToString & "个图块实例" & vbCrLf & "时间：" & span.Hours & "时" & span.Minutes & "分" & span.Seconds & "秒", "提示")
            Else
                MessageBox.Show("转化成功,共生成" & ElementList.Count.ToString & "个图块实例" & vbCrLf & "时间：" & span.Hours & "时" & span.Minutes & "分" & span.Seconds & "秒" & vbCrLf & "转化失败" & areaCount - ElementList.Count & "个图块实例，" & lostText, "提示")
            End If
            Catch ex As Exception
                MarqueeClass.EndProgress()
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws one revision cloud around the union outline of each extracted block, passing 500 to
    ''' DrawRevisionCloud. All clouds share one transaction, and its commit in Finally keeps the
    ''' clouds drawn before any failure.
    ''' </summary>
    Private Sub DrawCloud()
        If chb_cloud.Checked Then
            If BoundingBoxClassList.Count > 0 Then
                Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "draw cloud")
                Try
                    tx.Start()
                    For Each boundingBox In BoundingBoxClassList
                        PublicMethod.DrawRevisionCloud(boundingBox.Union, Nothing, 500)
                    Next
                Catch ex As Exception
                Finally
                    tx.Commit()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entries of txtBZ are matched to ZFCol by position, not by name. For example, "A,,C" reads
    ''' ZFCol(1) and ZFCol(3) and skips the blank second entry.
    ''' </summary>
    Private Sub GetBZ()
        Dim strAry() As String = txtBZ.Text.Split(",").ToArray()
        For i As Integer = 0 To strAry.Count - 1
            If strAry(i) Is Nothing OrElse String.IsNullOrEmpty(strAry(i).Trim) Then Continue For
            Dim layerIndex As Integer = i + 1
            Dim zfName As String = ZFCol(layerIndex)
            Dim zfElemCol As Collection = Nothing
            ' Layers missing from AllLayerCol, or mapped to Nothing, are skipped.
            If AllLayerCol.Contains(zfName) = False OrElse AllLayerCol(zfName) Is Nothing Then Continue For
            zfElemCol = AllLayerCol(zfName)
            If zfElemCol Is Nothing OrElse zfElemCol.Count = 0 Then Continue For
            For j As Integer = 1 To zfElemCol.Count
                ' Elements that cannot be turned into geometry return Nothing and are ignored.
                Dim obj As GraphicsBlock = CADConvertClass.GetGraphyByElem(zfElemCol(j))
                If obj Is Nothing Then Continue For
                Call AnalyseZF(obj)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Keeps each annotation text once, keyed by its rounded insertion point, and collects every
    ''' polyline as a possible leader without removing duplicates.
    ''' </summary>
    Private Sub AnalyseZF(ByVal obj As GraphicsBlock)
        If TypeOf obj Is TextObjectBlock Then
            Dim textobj As TextObjectBlock = obj
            ' The key is built before CreatTextBlock moves the text to its centre, so it reflects
            ' the insertion point. For example, a text at (1234.6, 50.2) gets the key "1235x50".
            Dim posKey As String = CInt(textobj.X) & "x" & CInt(textobj.Y)
            If bzTextCol.Contains(posKey) Then
                Exit Sub
            Else
                ' Rewrites the text's position and bounding rectangle before the text is stored.
                Call CreatTextBlock(textobj)
                Call CADChangeBase.Replaced(textobj)
                bzTextCol.Add(textobj, posKey)
            End If
        ElseIf TypeOf obj Is PolyLineBlock Then
            bzLineCol.Add(obj)
        End If
    End Sub

    ''' <summary>
    ''' Estimates the text length by laying the string out as a path in Arial italic at size 200 and
    ''' taking its width. It then moves the text from its insertion point to the middle of a segment
    ''' of that length along the text angle. The text object is changed in place, and DblMbr becomes
    ''' the bound of that segment.
    ''' </summary>
    Private Sub CreatTextBlock(ByRef textobj As TextObjectBlock)
        Dim textSize As New SizeF
        Dim m_TextPath As Drawing2D.GraphicsPath
        m_TextPath = New Drawing2D.GraphicsPath
        ' TextStr is a property passed ByRef, so the replaced string is written back before
        ' measuring.
        Call Replaced(textobj.TextStr)
        m_TextPath.AddString(textobj.TextStr, New FontFamily("arial"), FontStyle.Italic, 200, New PointF(0, 0), StringFormat.GenericDefault)
        Dim rectf As RectangleF = m_TextPath.GetBounds()
        Dim firstPoint As New PointDouble(textobj.X, textobj.Y)
        Dim secondPt As PointDouble = ComponentMath.GetExtendPt(firstPoint, textobj.Angle, rectf.Width)
        Dim ptCenter As PointDouble = CADComponentMath.GetCenterPtByLine(firstPoint, secondPt)
        textobj.X = ptCenter.X
        textobj.Y = ptCenter.Y
        Dim bound As GraphicsBlock = LayerObjectClass.ConstructGraphy(firstPoint, secondPt)
        textobj.DblMbr = bound.DblMbr
    End Sub

    ''' <summary>
    ''' Rewrites the listed special characters, and their literal escaped form, as "%%" codes, so
    ''' the text can be measured and compared as ordinary text. Trim runs from the sixth replacement
    ''' on.
    ''' </summary>
    Private Shared Sub Replaced(ByRef textValue As String)
        textValue = textValue.Replace("\U+0084", "%%132")                 '常坡度符号  0084表示一个特殊符号
        textValue = textValue.Replace(ChrW(&HE532), "%%132")              '常坡度符号
        textValue = textValue.Replace(ChrW(&HE533), "%%133")              '尖坡度符号
        textValue = textValue.Replace(ChrW(&HE530), "%%132")              '平坡度符号
        textValue = textValue.Replace(ChrW(&H84), "%%132")                '常坡度符号 平坡度符号 C130 C132相同
        textValue = textValue.Replace(ChrW(&H99), "%%132").Trim()         '常坡度符号 平坡度符号 C130 C132相同
        textValue = textValue.Replace(ChrW(&H82), "%%130").Trim()         '，不能直接转换
        textValue = textValue.Replace(ChrW(&H85), "%%133").Trim()         '，不能直接转换
    End Sub

    ''' <summary>
    ''' Gives each block a Number in two passes. The first takes the nearest annotation text within
    ''' 500 of the block outline. The second lets a leader line or line group that touches the block
    ''' override that number.
    ''' </summary>
    Private Sub GetBlockNumber()
        Dim bzTextDic As New Dictionary(Of GraphicsBlock, List(Of String))
        Call GetLineGroupText(bzTextDic)
        For i As Integer = 0 To BoundingBoxClassList.Count - 1
            Dim bounding As BoundingBoxClass = BoundingBoxClassList(i)
            Dim minLen As Double = Double.MaxValue
            Dim findStr As String = Nothing
            For j As Integer = 1 To bzTextCol.Count
                Dim ptext As TextObjectBlock = bzTextCol(j)
                Dim unionMbr As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(bounding.Union)
                Dim obj As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(unionMbr)
                Dim dist As Double = ComponentMath.GetPtToObjMinLen(New PointDouble(ptext.X, ptext.Y), obj)
                ' A text counts only if it is closer than 500 and closer than any earlier match.
                ' For example, texts at 120 and 300 give the one at 120, and a text at 600 gives
                ' nothing.
                If dist < 500 AndAlso dist < minLen Then
                    minLen = dist
                    findStr = ptext.TextStr
                End If
            Next
            ' Blocks with no nearby text keep whatever Number they already had.
            If findStr IsNot Nothing Then BoundingBoxClassList(i).Number = findStr
        Next
        ' Runs after the proximity pass, so a leader match always wins over a nearby text.
        For index = 0 To bzTextDic.Count - 1
            Dim Key As GraphicsBlock = bzTextDic.Keys.ToList()(index)
            For k = 0 To BoundingBoxClassList.Count - 1
                Dim unionMbr As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(BoundingBoxClassList(k).Union)
                Dim obj As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(unionMbr)
                Dim tempobj As GraphicsBlock = obj
                ' A single polyline is rebuilt as a straight segment from its end points before
                ' the intersection test.
                If TypeOf Key Is PolyLineBlock Then '单独的直线
                    Dim lineBlock As PolyLineBlock = Key
                    Dim ptBeg1 As New PointDouble
                    Dim ptEnd1 As New PointDouble
                    lineBlock.GetBegEndPoint(ptBeg1, ptEnd1)
                    lineBlock = LayerObjectClass.ConstructGraphy(ptBeg1, ptEnd1)
                    Dim IsIntersect As Boolean = LayerObjectClass.IsIntersection(lineBlock, tempobj)
                    If IsIntersect Then
                        Dim cadleninfo As List(Of String) = bzTextDic(Key)
                        Dim numberText As String = cadleninfo(0)
                        BoundingBoxClassList(k).Number = numberText
                        ' Each leader sets the number of only the first block it crosses, in list
                        ' order.
                        Exit For
                    End If
                ElseIf TypeOf Key Is UnionBlock Then '直线组
                    Dim unionObj As UnionBlock = Key
                    Dim IsIntersect As Boolean = False
                    For l = 1 To unionObj.data.Count
                        Dim lineBlock As GraphicsBlock = unionObj.data(l)
                        Dim ptBeg1 As PointDouble
                        Dim ptEnd1 As PointDouble
                        lineBlock.GetBegEndPoint(ptBeg1, ptEnd1)
                        If LayerObjectClass.IsIntersection(lineBlock, tempobj) Then
                            Dim cadleninfo As List(Of String) = bzTextDic(Key)
                            Dim numberText As String = cadleninfo(0)
                            BoundingBoxClassList(k).Number = numberText
                            IsIntersect = True
                            Exit For
                        End If
                    Next
                    If IsIntersect Then
                        Exit For
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the map from leader to text. For each line, or each member line of a group, it picks
    ''' the aligned text whose near end is closest to the line. The match uses the perpendicular
    ''' foot from the text's insertion point. That foot must pass ComponentMath.IsBreakLine, the
    ''' text angle must match the line angle, and at least one end of the text must lie within 650
    ''' of the foot.
    ''' </summary>
    Private Sub GetLineGroupText(ByRef bzTextDic As Dictionary(Of GraphicsBlock, List(Of String)))
        Dim lineGroup As New List(Of GraphicsBlock)
        lineGroup = GetLineGroup()
        For index = 0 To lineGroup.Count - 1
            Dim aimObj As GraphicsBlock = Nothing
            Dim minLen As Double = Double.MaxValue
            Dim aimTextObj As TextObjectBlock = Nothing
            If TypeOf lineGroup(index) Is PolyLineBlock Then
                aimObj = lineGroup(index)
                Dim ptBeg1, ptEnd1 As PointDouble
                aimObj.GetBegEndPoint(ptBeg1, ptEnd1)
                Dim lineAngle As Double = ComponentMath.GetLineAngle(ptBeg1, ptEnd1)
                For j = 1 To bzTextCol.Count
                    Dim textBlock As TextObjectBlock = bzTextCol(j)
                    Dim firstPt As New PointDouble(textBlock.X, textBlock.Y)
                    ' The far end of the text is found by extending from the insertion point along
                    ' the text angle by MBR.XMax.
                    Dim secondPt As PointDouble = ComponentMath.GetExtendPt(firstPt, textBlock.Angle, textBlock.MBR.XMax)
                    Dim northPt As PointDouble = ComponentMath.NormalLineInterSect(firstPt, ptBeg1, ptEnd1)
                    If ComponentMath.IsBreakLine(ptBeg1, ptEnd1, northPt) = False Then Continue For
                    Dim dist1 As Double = ComponentMath.CalcDistance(northPt, firstPt)
                    Dim dist2 As Double = ComponentMath.CalcDistance(northPt, secondPt)
                    If dist1 > 650 AndAlso dist2 > 650 Then Continue For '二者之一即可
                    If ComponentMath.IsSameAngle(lineAngle, textBlock.Angle) = False Then Continue For '方向一致
                    ' Keeps whichever end is nearer. When both distances are exactly equal,
                    ' neither branch fires and the text is not chosen.
                    If dist1 < dist2 AndAlso dist1 < minLen Then
                        minLen = dist1
                        aimTextObj = textBlock
                    ElseIf dist2 < dist1 AndAlso dist2 < minLen Then
                        minLen = dist2
                        aimTextObj = textBlock
                    End If
                Next
                ' A single line needs a match closer than 600, stricter than the 650 filter. For
                ' example, a best distance of 620 passes the filter but is still dropped.
                If aimTextObj IsNot Nothing AndAlso minLen < 600 Then bzTextDic.Add(aimObj, New List(Of String) From {aimTextObj.TextStr})
            ElseIf TypeOf lineGroup(index) Is UnionBlock Then
                Dim unionObj As UnionBlock = lineGroup(index)
                aimObj = unionObj
                Dim textList As New List(Of TextObjectBlock)
                For l = 1 To unionObj.data.Count
                    Dim lineBlock As PolyLineBlock = unionObj.data(l)
                    Dim ptBeg1, ptEnd1 As PointDouble
                    lineBlock.GetBegEndPoint(ptBeg1, ptEnd1)
                    Dim lineAngle As Double = ComponentMath.GetLineAngle(ptBeg1, ptEnd1)
                    ' Resets for each member line, so every line of a group contributes at most
                    ' one text.
                    aimTextObj = Nothing
                    minLen = Double.MaxValue
                    For j = 1 To bzTextCol.Count
                        Dim textBlock As TextObjectBlock = bzTextCol(j)
                        Dim firstPt As New PointDouble(textBlock.X, textBlock.Y)
                        Dim secondPt As PointDouble = ComponentMath.GetExtendPt(firstPt, textBlock.Angle, textBlock.MBR.XMax)
                        Dim northPt As PointDouble = ComponentMath.NormalLineInterSect(firstPt, ptBeg1, ptEnd1)
                        If ComponentMath.IsBreakLine(ptBeg1, ptEnd1, northPt) = False Then Continue For
                        Dim dist1 As Double = ComponentMath.CalcDistance(northPt, firstPt)
                        Dim dist2 As Double = ComponentMath.CalcDistance(northPt, secondPt)
                        If dist1 > 650 AndAlso dist2 > 650 Then Continue For '二者之一即可
                        If ComponentMath.IsSameAngle(lineAngle, textBlock.Angle) = False Then Continue For
                        If dist1 < dist2 AndAlso dist1 < minLen Then
                            minLen = dist1
                            aimTextObj = textBlock
                        ElseIf dist2 < dist1 AndAlso dist2 < minLen Then
                            minLen = dist2
                            aimTextObj = textBlock
                        End If
                    Next
                    ' Group members use 650, the same limit as the filter.
                    If aimTextObj IsNot Nothing AndAlso minLen < 650 Then textList.Add(aimTextObj)
                Next
                ' index2 starts as 0..n-1 beside the text positions. After the two ComponentMath
                ' calls it is read as the order in which the texts are listed for the group.
                If textList.Count > 0 Then
                    Dim pts() As PointDouble = Nothing
                    Dim index2() As Integer = Nothing
                    For i As Integer = 0 To textList.Count - 1
                        Dim textObj As TextObjectBlock = textList(i)
                        If pts Is Nothing Then ReDim pts(0) Else ReDim Preserve pts(pts.Length)
                        If index2 Is Nothing Then ReDim index2(0) Else ReDim Preserve index2(index2.Length)
                        Dim pt As New PointDouble(textObj.X, textObj.Y)
                        pts(pts.Length - 1) = pt
                        index2(index2.Length - 1) = i
                    Next
                    ComponentMath.MinPointToX(pts, index2)
                    ComponentMath.MinPointToY(pts, index2)
                    Dim textaimList As New List(Of String)
                    If index2 IsNot Nothing Then
                        For Each i In index2
                            textaimList.Add(textList(i).TextStr)
                        Next
                    End If
                    If textaimList IsNot Nothing AndAlso textaimList.Count > 0 Then bzTextDic.Add(aimObj, textaimList)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Groups leader polylines that connect end to end. Starting from each remaining polyline, it
    ''' extends every member by 50 and merges any other polyline whose extension intersects it. Each
    ''' merged line is removed from bzLineCol and the union is rebuilt. A union is returned for each
    ''' seed.
    ''' </summary>
    Private Function GetLineGroup() As List(Of GraphicsBlock)
        Dim returnObjs As New List(Of GraphicsBlock)
        Dim newListObj() As GraphicsBlock = Nothing
        Dim i As Integer = 1
        Dim j As Integer = 1
        Dim flag As Boolean = False
        While i <= bzLineCol.Count
            If TypeOf bzLineCol(i) Is PolyLineBlock = False Then
                i += 1
                Continue While
            End If
            Dim lineBlock As PolyLineBlock = bzLineCol(i)
            newListObj = Nothing
            ReDim newListObj(0)
            newListObj(newListObj.Length - 1) = lineBlock
            Dim union As UnionBlock = Nothing
            union = LayerObjectClass.ConstructGraphy(newListObj)
            Dim ui As Integer = 1
            flag = False
            While ui <= union.data.Count
                Dim oneLine As GraphicsBlock = union.data(ui)
                ' The 50-unit extension lets lines that nearly touch count as connected.
                Dim oneLineExt As GraphicsBlock = LayerObjectClass.GetExtendLineArc(oneLine, 50)
                '找到所有和这个union走向一致的直线段
                Dim isFind As Boolean = False
                j = 1
                While j <= bzLineCol.Count
                    If TypeOf bzLineCol(j) Is PolyLineBlock = False OrElse i = j Then
                        j += 1
                        Continue While
                    End If
                    Dim dbobj As GraphicsBlock = bzLineCol(j)
                    '创建延长线判断是否相交
                    Dim dbObjExt As GraphicsBlock = LayerObjectClass.GetExtendLineArc(dbobj, 50)
                    If LayerObjectClass.IsIntersection(dbObjExt, oneLineExt) Then
                        ReDim Preserve newListObj(newListObj.Length)
                        newListObj(newListObj.Length - 1) = dbobj
                        ' Remove shifts the later items down, so j is not advanced after a merge.
                        bzLineCol.Remove(j)
                        flag = True
                        isFind = True
                        If newListObj IsNot Nothing Then
                            union = LayerObjectClass.ConstructGraphy(newListObj)
                        End If
                    Else
                        j += 1
                    End If
                End While
                ' After a merge the same member line is checked again, with j restarting at 1
                ' against the remaining lines.
                If isFind Then Continue While
                ui += 1
            End While
            If union IsNot Nothing Then
                returnObjs.Add(union)
            ElseIf newListObj IsNot Nothing Then
                union = LayerObjectClass.ConstructGraphy(newListObj)
                returnObjs.Add(union)
            Else
                returnObjs.Add(lineBlock)
            End If
            ' When anything was merged, i is not advanced, so the line now at position i is
            ' processed again as a seed.
            If flag Then Continue While
            i += 1
        End While
        Return returnObjs
    End Function
    ''' <summary>
    ''' One history row (number, layer name, instance count). PHistoryList holds these and is
    ''' serialized to JSON. The constructor's parameter names match the property names, which lets
    ''' Newtonsoft.Json rebuild rows through it.
    ''' </summary>
    Public Class BlockHistoryStorage
        Private MNumber As Integer
        Private MBlockName As String
        Private MBlockCount As Integer
        Public Sub New(ByVal number As Integer, ByVal blockName As String, ByVal blockCount As Integer)
            MNumber = number
            MBlockName = blockName
            MBlockCount = blockCount
        End Sub
        Public Property Number() As Integer
            Get
                Return MNumber
            End Get
            Set(ByVal value As Integer)
                MNumber = value
            End Set
        End Property
        Public Property BlockName() As String
            Get
                Return MBlockName
            End Get
            Set(ByVal value As String)
                MBlockName = value
            End Set
        End Property
        Public Property BlockCount() As Integer
            Get
                Return MBlockCount
            End Get
            Set(ByVal value As Integer)
                MBlockCount = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Updates the history row for BlockLayerName with the new count and instance ids, or appends a
    ''' row numbered count + 1. Ids are joined with commas: instances 101 and 205 give "101,205",
    ''' and an empty list leaves the id cell Nothing.
    ''' </summary>
    Public Sub SaveData(ByVal elementList As List(Of FamilyInstance))
        Dim levelFloor As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        ' Without a floor level for the active view nothing is recorded.
        If levelFloor Is Nothing Then Exit Sub
        Dim isExist As Boolean = False
        For i As Integer = 0 To dgvHistory.Rows.Count - 1
            Dim tempName As String = dgvHistory.Rows(i).Cells.Item("layername").Value.ToString()
            If tempName = BlockLayerName Then
                ' The count replaces the earlier value; it is not added to it.
                dgvHistory.Rows(i).Cells.Item("count").Value = elementList.Count
                Dim idName As String = Nothing
                For Each elem In elementList
                    If idName Is Nothing Then
                        idName = elem.Id.IntegerValue.ToString
                    Else
                        idName &= "," & elem.Id.IntegerValue.ToString
                    End If
                Next
                dgvHistory.Rows(i).Cells.Item("id").Value = idName
                isExist = True
                Exit For
            End If
        Next
        If isExist = False Then
            Dim rowNumber As Integer = 1
            If dgvHistory.Rows IsNot Nothing AndAlso dgvHistory.Rows.Count > 0 Then
                rowNumber = dgvHistory.Rows.Count + 1
            End If
            Dim idName As String = Nothing
            For Each elem In elementList
                If idName Is Nothing Then
                    idName = elem.Id.IntegerValue.ToString
                Else
                    idName &= "," & elem.Id.IntegerValue.ToString
                End If
            Next
            dgvHistory.Rows.Add(rowNumber.ToString, BlockLayerName, elementList.Count, idName)
        End If
    End Sub
    ''' <summary>
    ''' In "自定义标高" and "依附墙柱面" modes, each origin's Z becomes the floor level elevation plus the
    ''' offset converted from millimetres to feet. For example, elevation 10 ft and offset 3048 give
    ''' 20 ft. In other modes Z stays 0 from GetBoundBoxClassList.
    ''' </summary>
    Private Sub SetDependOnPlace()
        Dim levelFloor As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If cmbDependOn.Text = "自定义标高" OrElse cmbDependOn.Text = "依附墙柱面" Then
            For i As Integer = 0 To BoundingBoxClassList.Count - 1
                BoundingBoxClassList(i).Origt = New XYZ(BoundingBoxClassList(i).Origt.X, BoundingBoxClassList(i).Origt.Y, levelFloor.Elevation + CDbl(txbOffset.Text) / 304.8)
            Next
        End If
    End Sub
    '向量的计算
    Public Shared Function CalculationVector(ByVal targetXyz As XYZ, ByVal nowXyz As XYZ) As XYZ
        Dim returnXyz As New XYZ(targetXyz.X - nowXyz.X, targetXyz.Y - nowXyz.Y, targetXyz.Z - nowXyz.Z)
        Return returnXyz
    End Function
    '创建实例
    Private Sub CreatInstance(ByVal arrowSymbol As FamilySymbol, ByVal RevitDoc As Autodesk.Revit.DB.Document, ByVal createDoc As Autodesk.Revit.Creation.Document)
        Dim walls = New Autodesk.Revit.DB.FilteredElementCollector(RevitDoc).OfClass(GetType(Wall)).OfType(Of Wall)()
        Dim firstWall As Wall = walls.FirstOrDefault()
        Dim faceReferences As IList(Of Reference) =
          HostObjectUtils.GetSideFaces(firstWall, ShellLayerType.Exterior)
        ' create family instance
        Dim fi As FamilyInstance = createDoc.NewFamilyInstance(faceReferences(0), New XYZ(-51.659444225, 5.70251325, 10), New XYZ(0, 1, 1), arrowSymbol)
    End Sub
    '风井连接风管时，改变风管的长度
    Private Sub ChagneMeplen(ByVal mep As MEPCurve, ByVal p1 As XYZ, ByVal p2 As XYZ)
        Dim l1 As Line = TryCast((TryCast(mep.Location, LocationCurve)).Curve, Line)
        CType(mep.Location, LocationCurve).Curve = Line.CreateBound(p1, p2)
    End Sub
    '获取面中最长边
    Private Function GetEdgeLenMax(ByVal pf As PlanarFace) As Double
        Dim ear As New EdgeArrayArray
        Dim eai As EdgeArrayArrayIterator = pf.EdgeLoops.ForwardIterator
        While eai.MoveNext
            Dim ea As EdgeArray = TryCast(eai.Current, EdgeArray)
            If ea IsNot Nothing Then ear.Append(ea)
        End While
        Dim maxLen As Double = Double.MinValue
        For Each ea As EdgeArray In ear
            For Each edgeItem As Edge In ea
                If maxLen < edgeItem.AsCurve.Length Then maxLen = edgeItem.AsCurve.Length
            Next
        Next
        Return maxLen
    End Function
    '获取偏移值
    Private Sub GetOffset(ByVal Instance As FamilyInstance, ByVal offset As String)
        Instance.Parameter(CType(-1001364, BuiltInParameter)).SetValueString(offset)
    End Sub
    ''' <summary>
    ''' Each block layer name maps to a list of Collections, one per block instance. For each
    ''' instance it collects the polylines and arcs, builds their union and bounding rectangle, and
    ''' records the rectangle's origin converted from millimetres to feet with Z = 0. When ZLCol is
    ''' empty, the list from the previous pass is left in place.
    ''' </summary>
    Private Sub GetBoundBoxClassList()
        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Exit Sub
        BoundingBoxClassList = New List(Of BoundingBoxClass)
        For i As Integer = 1 To ZLCol.Count
            Dim zlName As String = ZLCol(i)
            If RevitDwgClass.AllBlockLayerCol.Contains(zlName) = False OrElse RevitDwgClass.AllBlockLayerCol(zlName) Is Nothing Then Continue For
            Dim zlListCol As List(Of Collection) = Nothing
            zlListCol = RevitDwgClass.AllBlockLayerCol(zlName)
            If zlListCol Is Nothing OrElse zlListCol.Count = 0 Then Continue For
            For m As Integer = 0 To zlListCol.Count - 1
                Dim zlElemCol As Collection = zlListCol(m)
                Dim areaObjs() As GraphicsBlock = Nothing
                For j As Integer = 1 To zlElemCol.Count
                    Dim graphy As GraphicsBlock = CADConvertClass.GetGraphyByElem(zlElemCol(j))
                    AnalyseZL(graphy, areaObjs)
                Next
                ' areaObjs stays Nothing when an instance has no polyline or arc.
                Dim areaUnion As GraphicsBlock = LayerObjectClass.ConstructGraphy(areaObjs)
                Dim areaMbr As MBRDoubleVar = Nothing
                areaMbr = OverlayClass.GetMbrByAreaObj(areaUnion)
                Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(areaMbr)
                Dim classObj As New BoundingBoxClass
                classObj.Origt = New XYZ(originPt.X / 304.8, originPt.Y / 304.8, 0)
                classObj.Mbr = areaMbr
                classObj.Union = areaUnion
                classObj.LayerName = zlName
                BoundingBoxClassList.Add(classObj)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Appends polylines and arcs to Objs, growing the array by one each time. Other geometry types
    ''' are ignored.
    ''' </summary>
    Private Sub AnalyseZL(ByVal obj As GraphicsBlock, ByRef Objs() As GraphicsBlock)
        If TypeOf obj Is PolyLineBlock Then
            If Objs Is Nothing Then ReDim Objs(0) Else ReDim Preserve Objs(Objs.Length)
            Objs(Objs.Length - 1) = obj
        ElseIf TypeOf obj Is ArcBlock Then
            If Objs Is Nothing Then ReDim Objs(0) Else ReDim Preserve Objs(Objs.Length)
            Objs(Objs.Length - 1) = obj
        End If
    End Sub

    ''' <summary>
    ''' The order matters. Storage is created before InitializeData reads the history, and family
    ''' data is loaded before GetCacheData, so cached values override the defaults. The history grid
    ''' is filled last.
    ''' </summary>
    Private Sub BlockChangeMinForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call CreatDatabase()
        Call InitializeData()
        Me.Text = FormName
        ' Device mode makes the form taller and shows the annotation layer controls, with the text
        ' box disabled and showing "可不提".
        If FormName = "设备转化" Then
            SplitZong.IsSplitterFixed = False
            Me.Height += 30
            GroupBox1.Height = 149
            Label6.Visible = True
            txtBZ.Visible = True
            txtBZ.Enabled = False
            txtBZ.Text = "可不提"
            btnTiQuBZ.Visible = True
            SplitZong.IsSplitterFixed = True
        End If

        Call FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
        '获取依附位置
        Call SetDependOnData()
        Call GetFamilyData(False)
        Call GetCacheData()
        Call SetDatagridViewData()
        ' A change of the tree's Enabled state triggers a dropdown refresh through SelectNode.
        AddHandler familyTree.EnabledChanged, AddressOf SelectNode
    End Sub
    ''' <summary>
    ''' Applies the cached values only when all five exist. The tree node is found by its Name at
    ''' any depth, and an empty first value clears the selection.
    ''' </summary>
    Private Sub GetCacheData()
        Dim cache As List(Of String) = Nothing
        CacheData.TryGetValue(FormName, cache)

        If cache IsNot Nothing AndAlso cache.Count > 4 Then
            familyTree.SelectedNode = If(String.IsNullOrEmpty(cache.Item(0)), Nothing, familyTree.Nodes.Find(cache.Item(0), True).FirstOrDefault())
            cbtFamily.Text = cache.Item(1)
            cmbType.Text = cache.Item(2)
            cmbDependOn.Text = cache.Item(3)
            txbOffset.Text = cache.Item(4)
        End If

    End Sub
    ''' <summary>
    ''' Fills the dependency choices for the mode and selects the first one. In "附件转化" mode the
    ''' single choice is fixed and the box is disabled.
    ''' </summary>
    Private Sub SetDependOnData()
        If FormName = "风口转化" Then
            cmbDependOn.Items.Add("依附风管底")
            cmbDependOn.Items.Add("依附风管顶")
            cmbDependOn.Items.Add("依附风管侧")
            cmbDependOn.Items.Add("连接风管底")
            cmbDependOn.Items.Add("自定义标高")
            cmbDependOn.SelectedIndex = 0
        ElseIf FormName = "开关照明转化" OrElse FormName = "设备转化" Then
            cmbDependOn.Items.Add("依附楼板底")
            cmbDependOn.Items.Add("依附楼板顶")
            cmbDependOn.Items.Add("依附天花板")
            cmbDependOn.Items.Add("依附墙柱面")
            cmbDependOn.Items.Add("自定义标高")
            cmbDependOn.SelectedIndex = 0
        ElseIf FormName = "附件转化" Then
            cmbDependOn.Items.Add("连接风管/管道")
            cmbDependOn.SelectedIndex = 0
            cmbDependOn.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' When the document has no symbol of the mode's categories, asks RevitCPUClass.GetFamily for
    ''' the named families inside a transaction. The filled list is local and not returned, so the
    ''' transaction keeps only what GetFamily changes in the document.
    ''' </summary>
    Public Sub GetOptionalFamilySymbol()
        Dim FamilySymbolList As New List(Of Element)
        FamilySymbolList = GetFamilySymbolList()
        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then
            Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "GetFamilySymbol")
            Try
                tx.Start()
                If FormName = "风口转化" Then
                    Call AddFamilySymbol(FamilySymbolList, "百叶窗 - 矩形 - 自垂 - 主体")
                    Call AddFamilySymbol(FamilySymbolList, "百叶风口 - 矩形 - 自垂 - 主体")
                ElseIf FormName = "开关照明转化" Then
                    Call AddFamilySymbol(FamilySymbolList, "低天棚灯具 - 嵌入式")
                ElseIf FormName = "附件转化" Then
                    Call AddFamilySymbol(FamilySymbolList, "水表 - 旋翼式 - 15 - 40 mm - 螺纹")
                    Call AddFamilySymbol(FamilySymbolList, "蝶阀 - D343H 型 - 蜗轮传动三偏心 - 法兰式")
                ElseIf FormName = "设备转化" Then
                    Call AddFamilySymbol(FamilySymbolList, "水槽 - 厨房 - 双联")
                End If
                tx.Commit()
            Catch ex As Exception
                tx.RollBack()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' TextChanged is detached while the tree and text are rebuilt and attached again at the end,
    ''' so the programmatic text changes do not each rebuild the type list.
    ''' </summary>
    Private Sub GetFamilyData(ByVal dropDwon As Boolean)
        RemoveHandler cbtFamily.TextChanged, AddressOf cbtFamily_TextChanged
        familyTree = cbtFamily.TreeView
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        Dim FamilySymbolList As New List(Of Element)
        FamilySymbolList = GetFamilySymbolList()
        Call SetFamilySymbol(FamilySymbolList, dropDwon)
        ' The type list is rebuilt on first load, or on a dropdown refresh when the current family
        ' no longer exists.
        If dropDwon = False OrElse isUpdateSymbol Then
            Call FamilyValueChange(FamilySymbolList)
        End If
        AddHandler cbtFamily.TextChanged, AddressOf cbtFamily_TextChanged
    End Sub
    ''' <summary>
    ''' Adds every symbol of the named family, if one is found.
    ''' </summary>
    Public Sub AddFamilySymbol(ByRef FamilySymbolList As List(Of Element), ByVal Name As String)
        Dim getFamily As Family = RevitCPUClass.GetFamily(Nothing, Name)
        If getFamily IsNot Nothing Then
            FamilySymbolList.AddRange(getFamily.GetFamilySymbolIds().Select(Function(id) m_doc.GetElement(id)))
        End If
    End Sub
    ''' <summary>
    ''' Builds the two-level tree without repeating categories or families. Unless a dropdown
    ''' refresh keeps the current choice, it selects the first category and sets the text to
    ''' "Category/Family" of that category's first child.
    ''' </summary>
    Private Sub SetFamilySymbol(ByVal FamilySymbolList As List(Of Element), ByVal dropDwon As Boolean)
        familyTree.Nodes.Clear()
        isUpdateSymbol = True
        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then
            cbtFamily.Text = Nothing
            cbtFamily.SelectedText = Nothing
        Else
            For Each elem In FamilySymbolList
                Dim Category As Category = DirectCast(elem, FamilySymbol).Family.FamilyCategory
                Dim FamilyName As String = DirectCast(elem, FamilySymbol).FamilyName
                Dim fatherNode As New TreeNode
                fatherNode.Text = Category.Name
                fatherNode.Name = Category.Name
                Dim childNode As New TreeNode
                childNode.Text = FamilyName
                childNode.Name = Category.Name & "/" & FamilyName
                fatherNode.Nodes.Add(childNode)
                Dim isExitFather As Boolean = False
                For Each originChildNode As TreeNode In familyTree.Nodes
                    If originChildNode.Text <> Category.Name Then
                        Continue For
                    Else
                        Dim isExitChild As Boolean = False
                        For Each grandsonnode As TreeNode In originChildNode.Nodes
                            If grandsonnode.Text <> FamilyName Then
                                Continue For
                            Else
                                isExitChild = True
                            End If
                        Next
                        If Not isExitChild Then
                            originChildNode.Nodes.Add(childNode)
                        End If
                        isExitFather = True
                    End If
                Next
                'DropDwon不是插入一个族添加到列表中，而是改变族类型和下拉列表，所以不能用CompareText判断
                If dropDwon Then
                    ' During a dropdown refresh, a current text that still names an existing
                    ' family keeps the current selection.
                    If cbtFamily.Text = Category.Name & "/" & FamilyName Then
                        isUpdateSymbol = False
                    End If
                End If
                If Not isExitFather Then
                    familyTree.Nodes.Add(fatherNode)
                End If
                fatherNode.ExpandAll()
            Next
            If dropDwon = False OrElse isUpdateSymbol Then
                familyTree.SelectedNode = familyTree.Nodes(0)
                cbtFamily.SelectedText = familyTree.SelectedNode.Text & "/" & familyTree.SelectedNode.Nodes(0).Text
                cbtFamily.Text = familyTree.SelectedNode.Text & "/" & familyTree.SelectedNode.Nodes(0).Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds the stored history rows to the grid. The id column stays empty because the stored rows
    ''' carry no ids.
    ''' </summary>
    Private Sub SetDatagridViewData()
        Dim levelFloor As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If levelFloor Is Nothing Then Exit Sub
        If PHistoryList Is Nothing = False Then
            For Each BlcokInfo In PHistoryList
                dgvHistory.Rows.Add(BlcokInfo.Number, BlcokInfo.BlockName, BlcokInfo.BlockCount)
            Next
        End If
    End Sub

    ''' <summary>
    ''' With no usable symbols the form shows a hint and closes. Otherwise it registers itself with
    ''' the handler and raises event 1, so ChangeModel(1) runs in Revit context.
    ''' </summary>
    Private Sub btnTiqu_Click(sender As Object, e As EventArgs) Handles btnTiqu.Click
        Call FuncIxreVik.PubModule.m_Handler.IsViewChange(m_doc.ActiveView)
        Dim FamilySymbolList As List(Of Element) = Nothing
        FamilySymbolList = GetFamilySymbolList()
        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then
            MessageBox.Show("请到项目浏览器确认对应族下方是否有族类型", "提示")
            Call AnalogButton.AnalogButton.SetOk()
            Me.Close()
            Exit Sub
        End If
        Call AnalogButton.AnalogButton.SetOk()
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        Call FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub
    ''' <summary>
    ''' Empties the picked layer names and the shared RevitDwgClass collections before a new pick.
    ''' </summary>
    Private Sub CleraData()
        If ZLCol IsNot Nothing Then ZLCol.Clear()
        If RevitDwgClass.AllBlockLayerCol IsNot Nothing Then RevitDwgClass.AllBlockLayerCol.Clear()
        If RevitDwgClass.CADGroupCol IsNot Nothing Then RevitDwgClass.CADGroupCol.Clear()
        If RevitDwgClass.m_AllLayerName IsNot Nothing Then RevitDwgClass.m_AllLayerName.Clear()
    End Sub
    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        Call FuncIxreVik.PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub
    ''' <summary>
    ''' Called after annotation layers are picked, to merge their names into txtBZ.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        Call Load_listzf()
    End Sub
    ''' <summary>
    ''' Appends each ZFCol name to txtBZ once, replacing the placeholder. For example, "可不提" with
    ''' ZFCol {A, B} becomes "A,B" and the box is enabled, while an empty result restores the
    ''' placeholder and disables it.
    ''' </summary>
    Private Sub Load_listzf()
        If Me.ZFCol IsNot Nothing Then
            For Each zfName As String In Me.ZFCol
                If String.IsNullOrEmpty(txtBZ.Text) OrElse txtBZ.Text = "可不提" Then
                    txtBZ.Text = zfName
                Else
                    Dim strary() As String = txtBZ.Text.ToString.Split(",")
                    If strary.Contains(zfName) Then
                        Continue For
                    End If
                    txtBZ.Text = txtBZ.Text & "," & zfName
                End If
            Next
        End If
        If Not String.IsNullOrEmpty(txtBZ.Text) AndAlso txtBZ.Text <> "可不提" Then
            txtBZ.Enabled = True
        Else
            txtBZ.Enabled = False
            txtBZ.Text = "可不提"
        End If
    End Sub

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub

    ''' <summary>
    ''' Always returns False.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        Return False
    End Function

    ''' <summary>
    ''' Closing is refused while an external event is still running. Otherwise it closes the preview
    ''' form, caches the selections and tells the handler that the form has closed.
    ''' </summary>
    Private Sub BlockChangeMinForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        AnalogButton.AnalogButton.SetOk()
        If FuncIxreVik.PubModule.m_Handler.IsEventRun() Then
            e.Cancel = True
            Exit Sub
        End If
        If changePreFrm IsNot Nothing AndAlso Not changePreFrm.IsDisposed Then changePreFrm.Close()
        If NonSymbol = False Then
            Call SetCacheData()
        End If

        Call FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.ChangeFormClosed)
    End Sub

    ''' <summary>
    ''' Creates the cache entry for FormName on first use and then appends or overwrites the five
    ''' values in the order GetCacheData reads them. An empty offset is stored as "0". With an empty
    ''' tree nothing is written, and a new empty entry is then ignored by GetCacheData.
    ''' </summary>
    Private Sub SetCacheData()
        Dim cache As List(Of String) = Nothing
        If CacheData.ContainsKey(FormName) Then
            cache = CacheData(FormName)
        Else
            cache = New List(Of String)
            CacheData.Add(FormName, cache)
        End If

        If cache IsNot Nothing AndAlso cache.Count > 0 Then
            If familyTree.Nodes Is Nothing OrElse familyTree.Nodes.Count = 0 Then Exit Sub
            cache.Item(0) = If(familyTree.SelectedNode Is Nothing, familyTree.Nodes(0).Name, familyTree.SelectedNode.Name)
            cache.Item(1) = cbtFamily.Text
            cache.Item(2) = cmbType.Text
            cache.Item(3) = cmbDependOn.Text
            If String.IsNullOrEmpty(txbOffset.Text) Then
                cache.Item(4) = "0"
            Else
                cache.Item(4) = txbOffset.Text
            End If
        Else
            If familyTree.Nodes Is Nothing OrElse familyTree.Nodes.Count = 0 Then Exit Sub
            cache.Add(If(familyTree.SelectedNode Is Nothing, familyTree.Nodes(0).Name, familyTree.SelectedNode.Name))
            cache.Add(cbtFamily.Text)
            cache.Add(cmbType.Text)
            cache.Add(cmbDependOn.Text)
            If String.IsNullOrEmpty(txbOffset.Text) Then
                cache.Add("0")
            Else
                cache.Add(txbOffset.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typing is blocked, so the value can only be chosen from the list.
    ''' </summary>
    Private Sub cbtFamily_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbtFamily.KeyPress
        Dim handled As Boolean = True
        e.Handled = True
    End Sub

    Private Sub cmbType_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbType.KeyPress
        Dim handled As Boolean = True
        e.Handled = True
    End Sub

    Private Sub cmbDependOn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbDependOn.KeyPress
        Dim handled As Boolean = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' In the three modes with an editable offset, text that fails NumberMatch is reset to "0" and
    ''' focus returns to the box.
    ''' </summary>
    Private Sub txbOffset_Leave(sender As Object, e As EventArgs) Handles txbOffset.Leave
        If cmbDependOn.Text = "连接风管底" OrElse cmbDependOn.Text = "自定义标高" OrElse cmbDependOn.Text = "依附墙柱面" Then
            If RebarChange.InputTextDecideClass.NumberMatch(txbOffset.Text, 4, True, True) = False Then
                txbOffset.Text = "0"
                txbOffset.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub cbtFamily_TextChanged(sender As Object, e As EventArgs) Handles cbtFamily.TextChanged
        Call FamilyValueChange()
    End Sub
    ''' <summary>
    ''' Without a list, reloads the symbols for the mode before rebuilding the types.
    ''' </summary>
    Private Sub FamilyValueChange(Optional ByVal FamilySymbolList As List(Of Element) = Nothing)
        If FamilySymbolList Is Nothing Then
            FamilySymbolList = GetFamilySymbolList()
        End If
        Call SetTypeValue(FamilySymbolList)
    End Sub
    ''' <summary>
    ''' Collects the mode's family symbols by built-in category. Device mode instead filters every
    ''' symbol by category name against the listed strings, so only categories whose names match
    ''' them exactly are kept. An unknown FormName returns Nothing.
    ''' </summary>
    Private Function GetFamilySymbolList() As List(Of Element)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        Dim FamilySymbolList As List(Of Element) = Nothing
        If FormName = "风口转化" Then
            FamilySymbolList = collector.OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_DuctTerminal).ToElements().ToList()
        ElseIf FormName = "开关照明转化" Then
            FamilySymbolList = collector.OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_LightingFixtures).ToElements().ToList()
            FamilySymbolList.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_LightingDevices).ToElements().ToList())
            FamilySymbolList.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_ElectricalFixtures).ToElements().ToList())
        ElseIf FormName = "附件转化" Then
            FamilySymbolList = collector.OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_DuctAccessory).ToElements().ToList()
            FamilySymbolList.AddRange(New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_PipeAccessory).ToElements().ToList())
        ElseIf FormName = "设备转化" Then
            Dim AllFamilySymbolList As IList(Of Element) = collector.OfClass(GetType(FamilySymbol)).ToElements
            Dim CategorysList As New List(Of String) From {"电气设备", "机械设备", "专用设备", "护理呼叫设备", "安全设备", "数据设备", "火警设备", "通讯设备", "电话设备", "常规模型", "卫浴装置"}
            FamilySymbolList = New List(Of Element)
            For Each elem In AllFamilySymbolList
                Dim FamilySymbol As FamilySymbol = elem
                If CategorysList.Contains(FamilySymbol.Family.FamilyCategory.Name) Then
                    FamilySymbolList.Add(FamilySymbol)
                End If
            Next
        End If
        Return FamilySymbolList
    End Function
    ''' <summary>
    ''' Keys the type list by symbol name, taking only symbols whose "Category/Family" equals
    ''' cbtFamily.Text and keeping the first of any duplicate names. It then rewrites cbtFamily.Text
    ''' from the tree selection. A category node becomes its first family, and a family node becomes
    ''' "parent/child".
    ''' </summary>
    Private Sub SetTypeValue(ByVal FamilySymbolList As List(Of Element))
        FamilySymbolDic = New Dictionary(Of String, FamilySymbol)
        cmbType.DataSource = Nothing
        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then Exit Sub
        Dim bs As New BindingSource
        For Each elem In FamilySymbolList
            Dim FamilySymbol As FamilySymbol = elem
            Dim Category As Category = FamilySymbol.Family.FamilyCategory
            Dim FamilyName As String = FamilySymbol.FamilyName
            If Category.Name & "/" & FamilyName <> cbtFamily.Text Then
                Continue For
            Else
                If FamilySymbolDic.ContainsKey(FamilySymbol.Name) Then
                    Continue For
                Else
                    FamilySymbolDic.Add(FamilySymbol.Name, FamilySymbol)
                End If
            End If
        Next
        ' The list is bound through a BindingSource that shows the key, and the first type is
        ' selected.
        If FamilySymbolDic.Count > 0 Then
            bs.DataSource = FamilySymbolDic
            cmbType.DataSource = bs
            cmbType.DisplayMember = "Key"
            cmbType.ValueMember = "Value"
            cmbType.SelectedIndex = 0
        End If
        If familyTree.SelectedNode IsNot Nothing Then
            If familyTree.SelectedNode.Parent Is Nothing Then
                cbtFamily.Text = familyTree.SelectedNode.Text & "/" & familyTree.SelectedNode.Nodes(0).Text
            Else
                cbtFamily.Text = familyTree.SelectedNode.Parent.Text & "/" & familyTree.SelectedNode.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the families but keeps the current choice when that choice still exists.
    ''' </summary>
    Private Sub SelectNode(ByVal sender As Object, ByVal e As EventArgs)
        Call GetFamilyData(True)
    End Sub

    ''' <summary>
    ''' Only these three modes take a manual offset, which starts at "0". The others show "自动计算" and
    ''' disable the box.
    ''' </summary>
    Private Sub cmbDependOn_TextChanged(sender As Object, e As EventArgs) Handles cmbDependOn.TextChanged
        If cmbDependOn.Text = "自定义标高" OrElse cmbDependOn.Text = "连接风管底" OrElse cmbDependOn.Text = "依附墙柱面" Then
            txbOffset.Enabled = True
            txbOffset.Text = "0"
        Else
            txbOffset.Enabled = False
            txbOffset.Text = "自动计算"
        End If
    End Sub

    ''' <summary>
    ''' Allows only digits, backspace and the characters - * / . +. Enter moves focus on by sending
    ''' Tab.
    ''' </summary>
    Private Sub txbOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txbOffset.KeyPress
        Dim handled As Boolean = If(CStr(e.KeyChar) <> ControlChars.Back AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not RebarChange.RegexFM.IsMatch(e.KeyChar.ToString(), "(\-|\*|\/|\.|\+)", Nothing), True, False)
        If handled Then
            e.Handled = True
        End If
        If CStr(e.KeyChar) = vbCr Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub

    Private Sub dgvHistory_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvHistory.CellDoubleClick
        If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' Clears any earlier highlight and then outlines each instance id in the row with model lines
    ''' at the instance's location height. Outline coordinates are divided by 304.8, giving feet
    ''' from the same millimetre units used in GetBoundBoxClassList.
    ''' </summary>
    Private Sub CreateModelLine(ByVal RowIndex As Integer)
        Dim idcolect As String = Convert.ToString(dgvHistory.Rows(RowIndex).Cells.Item("id").Value)
        Dim splitIds As List(Of String) = idcolect.Split(",").ToList()
        Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "create box")
        Dim collector As FilteredElementCollector = New FilteredElementCollector(m_doc)
        Call DeleteModelCurve()
        ModelCurveList.Clear()
        ' A row with no ids still clears the old highlight before exiting. The empty Split result
        ' is never parsed.
        If String.IsNullOrEmpty(idcolect) Then Exit Sub
        For Each idStr As String In splitIds
            Dim elem As Autodesk.Revit.DB.Element = m_doc.GetElement(New ElementId(CInt(idStr)))
            If elem Is Nothing Then Continue For
            ' Model elements have no owner view, so this takes the element's model bounding box.
            Dim bounding As BoundingBoxXYZ = elem.BoundingBox(m_doc.GetElement(elem.OwnerViewId))
            Dim boundMbr As MBRDoubleVar = RevitTransCadGraphy.GetMbrByBoundingBox(bounding)
            Dim boundObj As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(boundMbr)
            If boundObj Is Nothing Then Continue For
            Dim Acad_curveArry As New Autodesk.Revit.DB.CurveArray
            For Each gh In CType(boundObj, UnionBlock).data
                Dim lineBlock As PolyLineBlock = gh
                ' Assumes each id names a FamilyInstance with a point location.
                Dim ptBeg As XYZ = CType(CType(elem, FamilyInstance).Location, LocationPoint).Point
                Dim pt1 As PointDouble = Nothing
                Dim pt2 As PointDouble = Nothing
                lineBlock.GetBegEndPoint(pt1, pt2)
                Dim ptXyz1 As New XYZ(pt1.X / 304.8, pt1.Y / 304.8, ptBeg.Z)
                Dim ptXyz2 As New XYZ(pt2.X / 304.8, pt2.Y / 304.8, ptBeg.Z)
                Dim l2 As Line = Autodesk.Revit.DB.Line.CreateBound(ptXyz1, ptXyz2)
                Call Acad_curveArry.Append(l2)
            Next
            Call LineNewModelLine(Acad_curveArry)
        Next
    End Sub

    ''' <summary>
    ''' Deletes each curve in its own transaction and ignores curves that fail to delete. The list
    ''' itself is left as is; CreateModelLine clears it after calling this.
    ''' </summary>
    Private Sub DeleteModelCurve()
        If ModelCurveList Is Nothing OrElse ModelCurveList.Count = 0 Then Exit Sub
        Dim tx As New Autodesk.Revit.DB.Transaction(m_doc, "delete modelline")
        For Each curCurveArray In ModelCurveList
            For Each curveItem As Autodesk.Revit.DB.ModelCurve In curCurveArray
                Try
                    tx.Start()
                    m_doc.Delete(curveItem.Id)
                Catch ex As Exception
                Finally
                    tx.Commit()
                End Try
            Next
        Next
    End Sub

    Private Sub LineNewModelLine(ByVal curveary As Autodesk.Revit.DB.CurveArray)
        Dim levelFloor As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim tx As New Autodesk.Revit.DB.Transaction(m_doc)
        Dim modelcurveary As Autodesk.Revit.DB.ModelCurveArray = Nothing
        Try
            tx.Start("Create Model Line")
        Catch ex As Exception
        Finally
            tx.Commit()
        End Try
        If modelcurveary Is Nothing Then Exit Sub
        ' Each curve gets a projection line colour override of RGB 255,128,128 in the active view,
        ' each in its own transaction, and the array is then kept for later deletion.
        Dim overrideSetting = New OverrideGraphicSettings()
        For Each curveItem As Autodesk.Revit.DB.ModelCurve In modelcurveary
            Try
                tx.Start()
                overrideSetting = m_doc.ActiveView.GetElementOverrides(curveItem.Id)
                overrideSetting.SetProjectionLineColor(New Autodesk.Revit.DB.Color(255, 128, 128))
                m_doc.ActiveView.SetElementOverrides(curveItem.Id, overrideSetting)
            Catch ex As Exception
            Finally
                tx.Commit()
            End Try
        Next
        ModelCurveList.Add(modelcurveary)
    End Sub
    ''' <summary>
    ''' Raising 2 makes ChangeModel remove the highlight curves.
    ''' </summary>
    Private Sub BlockChangeMinForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        Call FuncIxreVik.PubModule.m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub btnTiQuBZ_Click(sender As Object, e As EventArgs) Handles btnTiQuBZ.Click
        Call FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.BZ)
    End Sub

    ''' <summary>
    ''' Keeps ZFCol in step with the text. For example, ZFCol {A, B, C} with text "A,C" drops B, and
    ''' i is not advanced after a removal because the items shift down. An empty text or the
    ''' placeholder clears ZFCol, and the placeholder is shown again.
    ''' </summary>
    Private Sub txtBZ_TextChanged(sender As Object, e As EventArgs) Handles txtBZ.TextChanged
        If String.IsNullOrEmpty(txtBZ.Text) = False AndAlso txtBZ.Text <> "可不提" Then
            Dim zfNameList As List(Of String) = txtBZ.Text.Split(",").ToList()
            Dim zfCopyCol As Collection = New Collection
            Dim i As Integer = 1
            While i <= ZFCol.Count
                Dim textName As String = ZFCol(i)
                Dim isExist As Boolean = False
                For Each zfName In zfNameList
                    If textName = zfName Then
                        isExist = True
                        Exit For
                    End If
                Next
                If isExist = False Then '只要不存在就删掉
                    ZFCol.Remove(i)
                    Continue While
                End If
                i += 1
            End While
        Else
            If ZFCol IsNot Nothing Then ZFCol.Clear()
        End If
        If String.IsNullOrEmpty(txtBZ.Text) OrElse txtBZ.Text = "可不提" Then
            txtBZ.Enabled = False
            txtBZ.Text = "可不提"
        End If
    End Sub

    ''' <summary>
    ''' Only backspace with a selection gets through. Whole entries selected by a click can be
    ''' deleted, but nothing can be typed.
    ''' </summary>
    Private Sub txtBZ_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBZ.KeyPress
        If (CStr(e.KeyChar) <> ControlChars.Back) Then
            e.Handled = True
        Else
            If (txtBZ.SelectionLength = 0) Then
                e.Handled = True
            End If
        End If

        If (CStr(e.KeyChar) = vbCr) Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub

    ''' <summary>
    ''' Closes the form on the next visibility change once isClose has been set.
    ''' </summary>
    Private Sub BlockChangeMainForm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If isClose Then
            Me.Close()
        End If
    End Sub
    Public isClose As Boolean = False
    ''' <summary>
    ''' Selects the comma-separated entry around the caret together with one adjacent comma, so one
    ''' backspace removes the entry and its separator. In "A1,B22,C3" with the caret at 4, commas at
    ''' 2 and 6 give Select(2, 4), which selects ",B22". With the caret at 1 it selects "A1,", and
    ''' with the caret at 8 it selects ",C3". Without commas the whole text is selected.
    ''' </summary>
    Private Sub txtBZ_MouseClick(sender As Object, e As MouseEventArgs) Handles txtBZ.MouseClick
        Dim index As Integer = txtBZ.SelectionStart
        Dim textStr As String = txtBZ.Text
        Dim lastIndex As Integer = textStr.Length - 1
        Dim chaAry = textStr.ToCharArray
        Dim biaodianStrExist() As Integer = Nothing
        For i = 0 To chaAry.Length - 1
            If chaAry(i).ToString = "," Then
                If biaodianStrExist Is Nothing Then
                    ReDim biaodianStrExist(0)
                Else
                    ReDim Preserve biaodianStrExist(biaodianStrExist.Length)
                End If
                biaodianStrExist(biaodianStrExist.Length - 1) = i
            End If
        Next
        Dim beginIndex As Integer = Integer.MinValue
        Dim endIndex As Integer = Integer.MaxValue
        If biaodianStrExist IsNot Nothing Then
            For i = 0 To biaodianStrExist.Length - 1
                If biaodianStrExist(i) < index AndAlso beginIndex < biaodianStrExist(i) Then beginIndex = biaodianStrExist(i)
                If biaodianStrExist(i) > index AndAlso endIndex > biaodianStrExist(i) Then endIndex = biaodianStrExist(i)
            Next
        End If
        If beginIndex <> Integer.MinValue AndAlso endIndex <> Integer.MaxValue Then
            txtBZ.Select(beginIndex, endIndex - beginIndex)
        ElseIf beginIndex <> Integer.MinValue Then
            txtBZ.Select(beginIndex, lastIndex - beginIndex + 1)
        ElseIf endIndex <> Integer.MaxValue Then
            txtBZ.Select(0, endIndex + 1)
        Else
            txtBZ.Select(0, lastIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the click selection, because a double click would otherwise select a single word.
    ''' </summary>
    Private Sub txtBZ_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles txtBZ.MouseDoubleClick
        Dim index As Integer = txtBZ.SelectionStart
        Dim textStr As String = txtBZ.Text
        Dim lastIndex As Integer = textStr.Length - 1
        Dim chaAry = textStr.ToCharArray
        Dim biaodianStrExist() As Integer = Nothing
        For i = 0 To chaAry.Length - 1
            If chaAry(i).ToString = "," Then
                If biaodianStrExist Is Nothing Then
                    ReDim biaodianStrExist(0)
                Else
                    ReDim Preserve biaodianStrExist(biaodianStrExist.Length)
                End If
                biaodianStrExist(biaodianStrExist.Length - 1) = i
            End If
        Next
        Dim beginIndex As Integer = Integer.MinValue
        Dim endIndex As Integer = Integer.MaxValue
        If biaodianStrExist IsNot Nothing Then
            For i = 0 To biaodianStrExist.Length - 1
                If biaodianStrExist(i) < index AndAlso beginIndex < biaodianStrExist(i) Then beginIndex = biaodianStrExist(i)
                If biaodianStrExist(i) > index AndAlso endIndex > biaodianStrExist(i) Then endIndex = biaodianStrExist(i)
            Next
        End If
        If beginIndex <> Integer.MinValue AndAlso endIndex <> Integer.MaxValue Then
            txtBZ.Select(beginIndex, endIndex - beginIndex)
        ElseIf beginIndex <> Integer.MinValue Then
            txtBZ.Select(beginIndex, lastIndex - beginIndex + 1)
        ElseIf endIndex <> Integer.MaxValue Then
            txtBZ.Select(0, endIndex + 1)
        Else
            txtBZ.Select(0, lastIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' Writes PHistoryList as JSON under FormName + level name + "设置". The caller wraps this in a
    ''' transaction.
    ''' </summary>
    Private Sub CacheConfiguationData()
        Dim levelFloor As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim PSTRTree As String = Newtonsoft.Json.JsonConvert.SerializeObject(PHistoryList)
        DataSaveClass.SetPropertyValue(FormName + levelFloor.Name + "设置", PSTRTree)
    End Sub

    ''' <summary>
    ''' Rebuilds PHistoryList from the grid rows. The id column is not carried over.
    ''' </summary>
    Private Sub CacheUIData()
        PHistoryList = New List(Of BlockChangeMainForm.BlockHistoryStorage)
        For Each itemrow As DataGridViewRow In dgvHistory.Rows
            Dim number As Integer = Convert.ToInt32(itemrow.Cells("number").Value)
            Dim layername As String = itemrow.Cells("layername").Value.ToString
            Dim count As Integer = Convert.ToInt32(itemrow.Cells("count").Value)
            Dim BlockHistroy As New BlockChangeMainForm.BlockHistoryStorage(number, layername, count)
            PHistoryList.Add(BlockHistroy)
        Next
    End Sub

    ''' <summary>
    ''' Created in CreatDatabase during Load and used to read and write the history JSON.
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage
    Public PHistoryList As List(Of BlockChangeMainForm.BlockHistoryStorage)
    ''' <summary>
    ''' DataSaveInDataStorage is constructed inside a transaction. A failure is rolled back and
    ''' shown.
    ''' </summary>
    Public Sub CreatDatabase()
        Dim tx As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(m_doc, "生成数据集")
        Try
            tx.Start()
            DataSaveClass = New DataSaveInDataStorage(m_doc)
            tx.Commit()
        Catch ex As Exception
            tx.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the history saved for this mode and the current floor level, and starts an empty list
    ''' when nothing is stored.
    ''' </summary>
    Private Sub InitializeData()
        Dim levelFloor As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim historyValue As String = DataSaveClass.GetProperValue(FormName + levelFloor.Name + "设置")
        If String.IsNullOrWhiteSpace(historyValue) = False Then
            PHistoryList = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of BlockChangeMainForm.BlockHistoryStorage))(historyValue)
        Else
            PHistoryList = New List(Of BlockChangeMainForm.BlockHistoryStorage)
        End If
    End Sub
End Class
