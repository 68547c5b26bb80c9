' Converts street-lamp blocks found in a linked CAD drawing into Revit family instances, keeps a
' per-level history of each conversion, and can turn selected lamps toward a picked drawing curve.
' Buttons and form closing pass an integer code to the Revit event handler, which calls back into
' ChangeModel with that code. A conversion collects block outlines per layer in
' GetBoundBoxClassList and hands them to StreerLampChange. It then records the created ids in the
' history grid and serializes the grid as JSON into document storage, keyed by form name and
' level. The family and type combos are rebuilt from generic-model symbols whose family name
' contains 路灯, and the last choices are kept in a shared cache that later instances of the form
' read.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports CadLib
Imports FuncIxreVik
Imports GraphicsMathLib
Imports RebarChange
Imports Newtonsoft.Json
Imports RevitLibIxreVik

''' <summary>
''' All working state lives in instance fields that persist between ChangeModel callbacks. Init must
''' therefore run before the form is shown, and the fields filled during one callback are read by
''' later ones.
''' </summary>
Public Class StreerLampChangeMainForm
    Implements BaseFormInterFace

    Implements IModelChangeUpdata

    ''' <summary>
    ''' Set by Init. GetStreerLamp and PickDwgCurve prompt through its active UI document, so codes
    ''' 1 and 3 fail if Init was skipped.
    ''' </summary>
    Public uiApp As Autodesk.Revit.UI.UIApplication
    Private ZFCol As Collection
    ''' <summary>
    ''' Block layer names, read 1-based by GetBoundBoxClassList. CleraData empties it at the start
    ''' of every pass of the conversion loop, and ChangeBlockLayer runs only when the extraction
    ''' step leaves it non-empty.
    ''' </summary>
    Private ZLCol As Collection
    Private AllLayerCol As Collection
    ''' <summary>
    ''' Texts keyed by their rounded insertion point "X,Y", so AnalyseZF keeps only the first text
    ''' at each integer position. GetBlockNumber and GetLineGroupText read it 1-based.
    ''' </summary>
    Private bzTextCol As Collection = New Collection
    ''' <summary>
    ''' Polylines gathered by AnalyseZF. GetLineGroup removes entries as it merges them into groups,
    ''' so the collection is consumed by one grouping run.
    ''' </summary>
    Private bzLineCol As Collection = New Collection
    ''' <summary>
    ''' Serves as the history row key in SaveData and appears in the confirmation prompt of
    ''' ChangeBlockLayer.
    ''' </summary>
    Private BlockLayerName As String
    ''' <summary>
    ''' Rebuilt on each GetBoundBoxClassList call. It stays Nothing until the first rebuild, and
    ''' DrawCloud and GetBlockNumber read whatever the last rebuild left.
    ''' </summary>
    Private BoundingBoxClassList As List(Of RebarChange.BoundingBoxClass)
    ''' <summary>
    ''' Maps symbol name to FamilySymbol for the family currently named in cbtFamily. cmbType is
    ''' bound to it, so cmbType.Text is always one of its keys or empty.
    ''' </summary>
    Private FamilySymbolDic As Dictionary(Of String, FamilySymbol)
    ''' <summary>
    ''' One ModelCurveArray per element drawn by CreateModelLine. DeleteModelCurve removes their
    ''' curves from the document.
    ''' </summary>
    Private ModelCurveList As List(Of ModelCurveArray) = New List(Of ModelCurveArray)
    ''' <summary>
    ''' The tree inside the cbtFamily drop-down, assigned in GetFamilyData. It must be set before
    ''' GetCacheData, SetCacheData or the EnabledChanged hookup in Load touch it.
    ''' </summary>
    Private treeView As TreeView

    '窗体编号
    Public FormName As String
    '是否没有内建模型
    Private NonSymbol As Boolean = False
    '是否更新族标记
    Private isUpdateSymbol As Boolean = True

    '窗体是否关闭
    Public isClose As Boolean = False

    ''' <summary>
    ''' Shared, so it outlives each form instance. The key is FormName and the value holds five
    ''' strings in this order: tree node, family text, type text, dependency text, offset.
    ''' </summary>
    Public Shared CacheData As New Dictionary(Of String, List(Of String))()

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
#Region "接口实现"
    '获取窗体名称
    Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            ' SetDependOnData and GetFamilySymbolList compare FormName with this same string. They
            ' fill their lists only when the caller passed this name to Init.
            Return "StreerLampChangeMinForm"
        End Get
    End Property
    '窗体初始化
    Public Sub Init(FormName As String, uiApp As Autodesk.Revit.UI.UIApplication, ZFCol As Collection, ZLCol As Collection, AllLayerCol As Collection)
        ' Load uses FormName for the window title, the cache key and the storage key, so Init has
        ' to run before the form is shown.
        Me.FormName = FormName
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
        Me.uiApp = uiApp
        '初始化可选族符号
        GetOptionalFamilySymbol()
    End Sub
    '模型修改内容
    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
        ' One Transaction object is reused. Each Start is paired with a Commit in a Finally block,
        ' so visibility changes are committed even when a call inside the Try throws.
        Dim tran As New Transaction(doc, "拆分:CADConvert,CreateGroup,SetOverrice")

        ' Integer codes come from EventRaise: 1 converts blocks, 2 (the window closing) removes the
        ' history model lines, 3 turns lamps toward a picked curve. A history row's cell arguments
        ' draw that row's lines.
        If TypeOf obj Is Integer Then
            If CInt(obj) = 1 Then
                ' Each pass clears the cached CAD data, changes drawing and layer visibility, and
                ' extracts one block set. The loop ends only when extraction returns Nothing.
                Do
                    '清空cad数据
                    CleraData()
                    Try
                        tran.Start()
                        RevitDwgClass.SetSelectedDwgVisible(True)
                        CADConvertEventHandler.SetSelectedLayerVisible(ZLCol, False)
                    Catch ex As Exception

                    Finally
                        tran.Commit()
                    End Try
                    '提取一个块
                    Dim obj1 As XYZ = RevitDwgClass.TiquBlockBySymbolName(ZLCol, True, BlockLayerName, True)
                    If obj1 Is Nothing Then   '-----如果没有内建模型
                        Exit Do       '---------跳出循环
                    End If

                    ' An empty layer collection after extraction skips conversion but does not end
                    ' the loop; the next pass extracts again.
                    If ZLCol.Count = 0 Then

                    Else
                        ' Any failure while converting one block set is swallowed, so the loop
                        ' carries on with the next extraction.
                        Try
                            ChangeBlockLayer()
                        Catch ex As Exception

                        End Try
                    End If

                Loop
                ' Runs once after the loop to restore drawing and layer visibility.
                Try
                    tran.Start()
                    RevitDwgClass.SetSelectedDwgVisible(False)
                    CADConvertEventHandler.SetSelectedLayerVisible(True)
                Catch ex As Exception

                Finally
                    tran.Commit()
                End Try
            ElseIf CInt(obj) = 2 Then
                DeleteModelCurve()
            ElseIf CInt(obj) = 3 Then
                ' Repeats pick-curve, pick-lamps, rotate until the user cancels either prompt.
                ' Cancelling the curve pick makes PickDwgCurve return Nothing, and cancelling the
                ' lamp pick makes GetStreerLamp return Nothing.
                Do
                    Dim pCurve = PickDwgCurve()

                    If pCurve Is Nothing Then
                        Exit Do
                    End If

                    Dim lstSelFamily As List(Of FamilyInstance) = New List(Of FamilyInstance)
                    lstSelFamily = GetStreerLamp()
                    If lstSelFamily Is Nothing OrElse lstSelFamily.Count = 0 Then
                        Exit Do
                    End If
                    For Each family In lstSelFamily
                        RotateFamilyInstance(pCurve, family)
                    Next

                Loop
            End If
        Else
            ' Any object that is not an Integer is treated as grid cell arguments; any other type
            ' throws InvalidCastException here.
            Dim e As DataGridViewCellEventArgs = obj
            CreateModelLine(e.RowIndex)
        End If

    End Sub

    '选择路灯
    Public Function GetStreerLamp() As List(Of FamilyInstance)
        Dim uidoc As UIDocument = uiApp.ActiveUIDocument
        Dim sel As Autodesk.Revit.UI.Selection.Selection = uidoc.Selection
        Dim lstSelFamily As List(Of FamilyInstance) = New List(Of FamilyInstance)
        Dim refer As IList(Of Reference) = Nothing

        ' Revit's PickObjects throws when the user cancels. That is turned into Nothing, which the
        ' code 3 loop treats as the signal to stop.
        Try
            refer = uiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New StreerLampSelectFilter,
                                                                 "请选择路灯...")
        Catch ex As Exception
            Return Nothing
        End Try

        For Each reference In refer
            Dim element As Element = doc.GetElement(reference.ElementId)
            ' Adding an Element to a FamilyInstance list compiles only with Option Strict Off. At
            ' run time it throws for any picked element that is not a FamilyInstance.
            lstSelFamily.Add(element)
        Next

        GetStreerLamp = lstSelFamily
    End Function
    '旋转族
    Public Sub RotateFamilyInstance(ByVal pCurve As Curve, ByVal FamilyInstance As FamilyInstance)
        ' Makes two passes, each in its own transaction. A pass aligns the lamp's facing with the
        ' horizontal direction toward the curve, then adds a quarter turn. A failure rolls back
        ' only that pass.
        Dim tran As New Transaction(doc, "旋转族")
        Dim RotateData As Dictionary(Of XYZ, Double) = New Dictionary(Of XYZ, Double)

        Dim curpoint As XYZ = CType(FamilyInstance.Location, LocationPoint).Point
        ' The rotation axis is vertical, from Z 0 to Z 1, through the lamp's location point taken
        ' before any rotation.
        Dim firstVectorPortPoint = New XYZ(curpoint.X, curpoint.Y, 0)
        Dim index As Integer = 0
        ' index takes the values 0 and 1, so the body runs exactly twice.
        While (index <= 1)
            Try
                tran.Start()
                RotateData = Rotate(pCurve, FamilyInstance)
                ' AngleTo is unsigned, between 0 and π, and Rotate always turns positively about
                ' +Z. If the facing still differs from the computed direction by more than π/180
                ' radians (one degree), Rotate is applied once more.
                If FamilyInstance.FacingOrientation.AngleTo(RotateData.First().Key) > Math.PI / 180 Then
                    Rotate(pCurve, FamilyInstance)
                End If


                ' Adds a fixed quarter turn (π/2) after the alignment in the same transaction.
                ElementTransformUtils.RotateElement(doc, FamilyInstance.Id,
                                                    Line.CreateBound(firstVectorPortPoint,
                                                                     New XYZ(firstVectorPortPoint.X, firstVectorPortPoint.Y, 1)),
                                                    Math.PI / 2)

                tran.Commit()

            Catch ex As Exception
                ' Discards every rotation of this pass, including the alignment.
                tran.RollBack()

            End Try

            index = index + 1
        End While
    End Sub
    ''' <summary>
    ''' Returns a one-entry dictionary. The key is the horizontal unit vector from the lamp base to
    ''' its nearest point on pCurve, and the value is that horizontal distance. The element is
    ''' turned by the angle between its facing and this vector.
    ''' </summary>
    Public Function Rotate(ByVal pCurve As Curve, ByVal FamilyInstance As FamilyInstance) _
        As Dictionary(Of XYZ, Double)

        Dim RotateData As Dictionary(Of XYZ, Double) = New Dictionary(Of XYZ, Double)
        Dim curColumnPoint As XYZ = CType(FamilyInstance.Location, LocationPoint).Point

        ' The base level offset is subtracted so the projection starts from the level point.
        ' Without the parameter the offset counts as 0.
        Dim ParameterFamilyInstance As Parameter = FamilyInstance.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
        Dim ParameterFamilyValue As Double = 0
        If Not ParameterFamilyInstance Is Nothing Then
            ParameterFamilyValue = ParameterFamilyInstance.AsDouble()
        End If

        curColumnPoint = New XYZ(curColumnPoint.X, curColumnPoint.Y, curColumnPoint.Z - ParameterFamilyValue)
        Dim firstVectorPortPoint = New XYZ(curColumnPoint.X, curColumnPoint.Y, 0)

        ' Example: a lamp at (10,5,3) with offset 3 becomes (10,5,0). Projected onto a line along
        ' the X axis it gives (10,0,0), so the vector is (0,-1,0) and the distance is 5.
        Dim result As IntersectionResult = pCurve.Project(curColumnPoint)
        Dim secondVectorPortPoint = New XYZ(result.XYZPoint.X, result.XYZPoint.Y, 0)
        Dim firstVector As XYZ = (secondVectorPortPoint - firstVectorPortPoint).Normalize
        RotateData.Add(firstVector, secondVectorPortPoint.DistanceTo(firstVectorPortPoint))
        ' Rotation errors are swallowed. The dictionary is still returned so RotateFamilyInstance
        ' can compare the resulting facing.
        Try
            ElementTransformUtils.RotateElement(doc, FamilyInstance.Id,
                                                Line.CreateBound(firstVectorPortPoint,
                                                                 New XYZ(firstVectorPortPoint.X, firstVectorPortPoint.Y, 1)),
                                                FamilyInstance.FacingOrientation.AngleTo(RotateData.First().Key))

        Catch ex As Exception

        End Try

        Return RotateData

    End Function
    '变更图层
    Private Sub ChangeBlockLayer()
        '创建块外包边界于集合BoundingBoxClassList中
        GetBoundBoxClassList()
        ' No outlines were found on the listed layers, so nothing is prompted or created.
        If BoundingBoxClassList.Count = 0 Then
            Return
        End If

        If MessageBox.Show("识别到" & CType(BoundingBoxClassList.Count, String) & "个外包边界，是否将其转换为" & BlockLayerName & "图层图元？",
                        "提示", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
            Return
        End If

        Dim progressbar As New MarqueeProgressClass
        progressbar.StartProgress("正在创建模型...")
        Dim sTime As DateTime = DateTime.Now
        Dim boxCount As Integer = BoundingBoxClassList.Count
        ' Throws KeyNotFoundException when cmbType.Text is not a key of FamilySymbolDic, for
        ' example when the chosen family has no types.
        Dim FamilySymbol = FamilySymbolDic(cmbType.Text)
        Dim StreerLampChange As StreerLampChange = New StreerLampChange()
        ' The offset text goes through as typed. When the dependency option disables the box, it
        ' holds "不可用" rather than a number.
        StreerLampChange.Init(FormName, cmbDependOn.Text, txbOffset.Text, FamilySymbol, BoundingBoxClassList)

        ' The returned instances decide the success count; any box without a matching instance
        ' counts as failed in the final message.
        Dim elementList = StreerLampChange.BlockLayerChange()

        ' The order matters. SaveData updates the grid, CacheUIData copies the grid into
        ' PHistoryList, and CacheConfiguationData serializes that list.
        SaveData(elementList)

        '此处序列化历史记录数据
        CacheUIData()

        ' Writing to document storage modifies the document, so the save runs in its own
        ' transaction and is rolled back on error.
        Dim tran = New Transaction(doc, "CacheSelectionData")
        Try
            tran.Start()
            '缓存配置数据，以便下次使用方便
            CacheConfiguationData()
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
        '生成修订云线
        DrawCloud()
        progressbar.EndProgress()
        Dim eTime As DateTime = DateTime.Now
        Dim tempTime As TimeSpan = eTime.Subtract(sTime)
        Dim ic As String = "请检查未生成的块"
        ' Example: 10 outlines and 8 created instances give the second message, reporting 8
        ' created and 2 failed.
        If elementList.Count = boxCount Then
            MessageBox.Show("创建成功" & elementList.Count.ToString & "个，用时" & tempTime.Hours & "小时" & tempTime.Minutes &
                            "分" & tempTime.Seconds & "秒", "提示")
        Else
            MessageBox.Show("创建成功" & elementList.Count.ToString & "个，用时" & tempTime.Hours & "小时" & tempTime.Minutes &
                            "分" & tempTime.Seconds & "秒，失败" & (boxCount - elementList.Count) & "个，" & ic, "提示")
        End If
    End Sub

    '生成修订云线
    Private Sub DrawCloud()
        ' Clouds are drawn only when the checkbox is ticked and the last rebuild found outlines.
        If (chb_cloud.Checked AndAlso BoundingBoxClassList.Count > 0) Then
            Dim tran = New Transaction(doc, "ShowCloudCopy")
            Try
                tran.Start()
                For Each item In BoundingBoxClassList
                    PublicMethod.DrawRevisionCloud(item.Union, Nothing, 500)
                Next
            Catch ex As Exception

            Finally
                ' Committed in Finally, so clouds drawn before a failing outline are kept.
                tran.Commit()
            End Try

        End If

    End Sub

    '分析CAD图纸提取的文字与线
    Private Sub AnalyseZF(obj As GraphicsBlock)
        If TypeOf obj Is TextObjectBlock Then
            Dim textobj As TextObjectBlock = obj
            ' CInt rounds half to even. A text at (1200.4, 350.6) gets the key "1200,351", and a
            ' later text at (1199.6, 351.4) hits the same key and is dropped.
            Dim key As String = CInt(textobj.X) & "," & CInt(textobj.Y)
            If bzTextCol.Contains(key) = True Then

            Else
                CreatTextBlock(textobj)
                bzTextCol.Add(textobj, key)
            End If

        ElseIf TypeOf obj Is PolyLineBlock Then
            bzLineCol.Add(obj)
        End If
    End Sub

    ''' <summary>
    ''' Estimates the text's drawn width from a GraphicsPath layout with a fixed font and em size
    ''' 200. It moves the insertion point to the middle of a segment of that width along the text
    ''' angle and takes DblMbr from that segment.
    ''' </summary>
    Private Sub CreatTextBlock(ByRef textobj As TextObjectBlock)
        Dim textSize As Drawing.SizeF
        textSize = New Drawing.SizeF
        Dim gp As Drawing2D.GraphicsPath
        gp = New Drawing2D.GraphicsPath


        ' TextStr is normalized before measuring, so the width matches the rewritten string.
        Replaced(textobj.TextStr)
        gp.AddString(textobj.TextStr, New Drawing.FontFamily("仿宋"), 2, 200, New Drawing.PointF(0, 0),
                     Drawing.StringFormat.GenericDefault)
        Dim rectf = gp.GetBounds
        Dim PointBegin = New PointDouble(textobj.X, textobj.Y)
        Dim PointEnd = ComponentMath.GetExtendPt(PointBegin, textobj.Angle, rectf.Width)

        Dim CenterPt = CADComponentMath.GetCenterPtByLine(PointBegin, PointEnd)
        textobj.X = CenterPt.X
        textobj.Y = CenterPt.Y

        Dim obj As GraphicsBlock = LayerObjectClass.ConstructGraphy(PointBegin, PointEnd)
        textobj.DblMbr = obj.DblMbr

    End Sub

    ''' <summary>
    ''' The order of replacements matters. Full-width brackets and colons become ASCII, every ')'
    ''' then becomes '(', and '层' is replaced last so its ')' survives. For example, '1F（2）层'
    ''' becomes '1F(2()'.
    ''' </summary>
    Private Shared Sub Replaced(ByRef str As String)
        str = str.Replace("（", "(")
        str = str.Replace("：", "(")
        str = str.Replace("）", ")")
        str = str.Replace("(", "(")
        str = str.Replace(")", "(")
        str = str.Replace(":", "(").Trim()
        str = str.Replace("f", "F").Trim()
        str = str.Replace("层", ")").Trim()
    End Sub

    '获取流水号
    Private Sub GetBlockNumber()
        ' Runs in two phases. First each outline takes the nearest text within 500 of its
        ' rectangle. Then texts attached to leader-line groups overwrite that number for the
        ' outline their line crosses.
        Dim bzTextDic As Dictionary(Of GraphicsBlock, List(Of String)) = New Dictionary(Of GraphicsBlock, List(Of String))
        '获取线附近的所有文字
        GetLineGroupText(bzTextDic)
        Dim len As Integer = BoundingBoxClassList.Count - 1
        For n = 0 To len
            Dim temp As BoundingBoxClass = BoundingBoxClassList(n)
            Dim tempLen As Double = Double.MaxValue
            Dim tempStr As String = Nothing
            Dim slen As Integer = bzTextCol.Count
            For m = 1 To slen
                Dim tempobj As TextObjectBlock = bzTextCol(m)
                Dim mbr As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(temp.Union)
                Dim obj As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(mbr)

                Dim pt As PointDouble = New PointDouble(tempobj.X, tempobj.Y)

                Dim ptLen As Double = ComponentMath.GetPtToObjMinLen(pt, obj)
                ' Keeps the nearest text under 500. With candidates at 320 and 480 the first wins,
                ' and a text at 520 is never considered.
                If ptLen < 500 AndAlso ptLen < tempLen Then
                    tempLen = ptLen
                    tempStr = tempobj.TextStr
                End If

            Next

            ' Outlines with no text in range keep their previous Number.
            If tempStr IsNot Nothing Then
                BoundingBoxClassList(n).Number = tempStr
            End If

        Next

        ' Within one group, only the first outline in list order that the line crosses is
        ' labelled. A later group crossing the same outline overwrites it.
        For n As Integer = 0 To bzTextDic.Count - 1
            Dim BlockName As GraphicsBlock = bzTextDic.Keys.ToList(n)
            For i As Integer = 0 To BoundingBoxClassList.Count - 1
                Dim mbr As MBRDoubleVar = OverlayClass.GetMbrByAreaObj(BoundingBoxClassList(i).Union)
                Dim mbrUnion As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(mbr)
                Dim Dwgobj As GraphicsBlock = mbrUnion
                If TypeOf BlockName Is PolyLineBlock Then
                    Dim linearc As PolyLineBlock = BlockName
                    Dim pt1 As PointDouble = New PointDouble
                    Dim pt2 As PointDouble = New PointDouble
                    linearc.GetBegEndPoint(pt1, pt2)
                    ' Only the polyline's end points are used, rebuilt as one straight segment for
                    ' the intersection test.
                    linearc = LayerObjectClass.ConstructGraphy(pt1, pt2)

                    If LayerObjectClass.IsIntersection(linearc, Dwgobj) = False Then
                        Continue For
                    End If


                    Dim TextList As List(Of String) = bzTextDic(BlockName)
                    ' Index 0 is always present, because GetLineGroupText adds only non-empty
                    ' lists.
                    Dim tstr As String = TextList(0)
                    BoundingBoxClassList(i).Number = tstr
                    Exit For

                ElseIf TypeOf BlockName Is UnionBlock Then
                    Dim Union As UnionBlock = BlockName
                    Dim ISUni As Boolean = False
                    Dim count As Integer = 0
                    ' For a merged group, the first member segment that crosses this outline
                    ' decides. ISUni then ends the search over outlines for this group.
                    For j As Integer = 1 To Union.data.Count
                        Dim obj As GraphicsBlock = Union.data(j)
                        Dim pt1 As PointDouble = New PointDouble
                        Dim pt2 As PointDouble = New PointDouble
                        obj.GetBegEndPoint(pt1, pt2)

                        If LayerObjectClass.IsIntersection(obj, Dwgobj) = False Then
                            Continue For
                        End If
                        Dim TextList As List(Of String) = bzTextDic(BlockName)
                        Dim tstr As String = TextList(0)
                        BoundingBoxClassList(i).Number = tstr
                        ISUni = True
                        Exit For
                    Next
                    If ISUni Then
                        Exit For
                    End If

                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' For each group from GetLineGroup, finds texts parallel to a segment whose start or end lies
    ''' close to it. It stores the chosen strings per group in bzTextDic.
    ''' </summary>
    Private Sub GetLineGroupText(ByRef bzTextDic As Dictionary(Of GraphicsBlock, List(Of String)))
        Dim BlockNameList As New List(Of GraphicsBlock)

        BlockNameList = GetLineGroup()
        For n As Integer = 0 To BlockNameList.Count - 1
            Dim block As GraphicsBlock = Nothing
            Dim tempLen As Double = Double.MaxValue
            Dim tempObj As TextObjectBlock = Nothing
            If TypeOf BlockNameList(n) Is PolyLineBlock Then
                block = BlockNameList(n)
                Dim pt1 As PointDouble = New PointDouble
                Dim pt2 As PointDouble = New PointDouble
                block.GetBegEndPoint(pt1, pt2)
                ' Only the end points are used, so a multi-vertex polyline is treated as the
                ' straight segment between them.
                Dim BlockAngle As Double = ComponentMath.GetLineAngle(pt1, pt2)

                For m As Integer = 1 To bzTextCol.Count
                    Dim textItem As TextObjectBlock = bzTextCol(m)
                    Dim pt As New PointDouble(textItem.X, textItem.Y)
                    ' The far end of the text is placed along its angle at a length of MBR.XMax.
                    Dim extPt As PointDouble = ComponentMath.GetExtendPt(pt, textItem.Angle, textItem.MBR.XMax)
                    ' This is the foot of the perpendicular from the text's insertion point onto
                    ' the segment. Texts whose foot fails IsBreakLine are skipped.
                    Dim interesPt As PointDouble = ComponentMath.NormalLineInterSect(pt, pt1, pt2)

                    If ComponentMath.IsBreakLine(pt1, pt2, interesPt) = False Then
                        Continue For
                    End If
                    Dim tempPt1Len As Double = ComponentMath.CalcDistance(interesPt, pt)
                    Dim tempPt2Len As Double = ComponentMath.CalcDistance(interesPt, extPt)
                    ' A text is dropped only when both its start and its far end are more than 650
                    ' from the foot.
                    If tempPt1Len > 650.0 AndAlso tempPt2Len > 650.0 Then
                        Continue For
                    End If

                    If ComponentMath.IsSameAngle(BlockAngle, textItem.Angle) = False Then
                        Continue For
                    End If

                    ' The nearer of the two distances is compared with the best so far. When the
                    ' two distances are equal, neither branch fires and the text is not taken.
                    If tempPt1Len < tempPt2Len AndAlso tempPt1Len < tempLen Then
                        tempLen = tempPt1Len
                        tempObj = textItem
                    ElseIf tempPt2Len < tempPt1Len AndAlso tempPt2Len < tempLen Then
                        tempLen = tempPt2Len
                        tempObj = textItem
                    End If
                Next
                ' A single polyline accepts its best text only under 600, while members of merged
                ' groups accept up to 650. A best distance of 620 is kept in a group but rejected
                ' here.
                If tempObj IsNot Nothing AndAlso tempLen < 600 Then
                    bzTextDic.Add(block, New List(Of String) From {tempObj.TextStr})
                End If

            ElseIf TypeOf BlockNameList(n) Is UnionBlock Then
                Dim Union As UnionBlock = BlockNameList(n)
                block = Union
                '元素线的角度大于0的文本列表
                Dim angText As List(Of TextObjectBlock) = New List(Of TextObjectBlock)
                ' Each member segment contributes at most one text. The same text can be picked by
                ' several members and then appears more than once.
                For m As Integer = 1 To Union.data.Count
                    Dim obj As PolyLineBlock = Union.data(m)
                    Dim pt1 As PointDouble = New PointDouble
                    Dim pt2 As PointDouble = New PointDouble
                    obj.GetBegEndPoint(pt1, pt2)
                    Dim BlockAngle As Double = ComponentMath.GetLineAngle(pt1, pt2)


                    tempObj = Nothing
                    tempLen = Double.MaxValue
                    For k As Integer = 1 To bzTextCol.Count
                        Dim textItem As TextObjectBlock = bzTextCol(k)
                        Dim pt As New PointDouble(textItem.X, textItem.Y)
                        Dim extPt As PointDouble = ComponentMath.GetExtendPt(pt, textItem.Angle, textItem.MBR.XMax)
                        Dim interesPt As PointDouble = ComponentMath.NormalLineInterSect(pt, pt1, pt2)

                        If ComponentMath.IsBreakLine(pt1, pt2, interesPt) = False Then
                            Continue For
                        End If

                        Dim tempPt1Len As Double = ComponentMath.CalcDistance(interesPt, pt)
                        Dim tempPt2Len As Double = ComponentMath.CalcDistance(interesPt, extPt)
                        If tempPt1Len > 650.0 AndAlso tempPt2Len > 650.0 Then
                            Continue For
                        End If

                        If ComponentMath.IsSameAngle(BlockAngle, textItem.Angle) = False Then
                            Continue For
                        End If

                        If tempPt1Len < tempPt2Len AndAlso tempPt1Len < tempLen Then
                            tempLen = tempPt1Len
                            tempObj = textItem
                        ElseIf tempPt2Len < tempPt1Len AndAlso tempPt2Len < tempLen Then
                            tempLen = tempPt2Len
                            tempObj = textItem
                        End If
                    Next

                    If tempObj IsNot Nothing AndAlso tempLen < 650 Then
                        angText.Add(tempObj)
                    End If

                Next
                '分析标注文字，对文字排序
                If angText.Count > 0 Then
                    ' The arrays grow one slot at a time. arrId holds positions in angText, so the
                    ' reordering can be mapped back to strings.
                    Dim arrPt As PointDouble() = Nothing
                    Dim arrId As Integer() = Nothing
                    For m As Integer = 0 To angText.Count - 1
                        Dim item As TextObjectBlock = angText(m)
                        If arrPt Is Nothing Then
                            ReDim arrPt(0)
                        Else
                            ReDim Preserve arrPt(0 To arrPt.Length)
                        End If
                        If arrId Is Nothing Then
                            ReDim arrId(0)
                        Else
                            ReDim Preserve arrId(0 To arrId.Length)
                        End If
                        Dim pt As New PointDouble(item.X, item.Y)
                        arrPt(arrPt.Length - 1) = pt
                        arrId(arrId.Length - 1) = m
                    Next
                    ' The order of arrId after MinPointToX and MinPointToY decides the order of
                    ' the stored strings; index 0 is what GetBlockNumber uses.
                    ComponentMath.MinPointToX(arrPt, arrId)
                    ComponentMath.MinPointToY(arrPt, arrId)
                    Dim listText As List(Of String) = New List(Of String)
                    If arrId IsNot Nothing Then
                        For Each idx In arrId
                            listText.Add(angText(idx).TextStr)
                        Next
                    End If
                    If listText IsNot Nothing AndAlso listText.Count > 0 Then
                        ' Only non-empty lists are stored, which keeps TextList(0) valid in
                        ' GetBlockNumber.
                        bzTextDic.Add(block, listText)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds chains of polylines. Each remaining polyline starts a group and absorbs every other
    ''' polyline whose copy, extended by 50, intersects an extended member. Absorbed lines are
    ''' removed from bzLineCol.
    ''' </summary>
    Private Function GetLineGroup() As List(Of GraphicsBlock)
        Dim BlockNameList As New List(Of GraphicsBlock)
        Dim ParamLoopArray() As GraphicsBlock = Nothing
        Dim Count As Integer = 1
        Dim Count1 As Integer = 1
        Dim bCompose As Boolean = False
        While Count <= bzLineCol.Count

            If TypeOf (bzLineCol(Count)) IsNot PolyLineBlock Then

            Else
                Dim line As PolyLineBlock = bzLineCol(Count)
                ParamLoopArray = Nothing
                ReDim ParamLoopArray(0)
                ParamLoopArray(ParamLoopArray.Length - 1) = line

                Dim Union As UnionBlock = Nothing
                Union = LayerObjectClass.ConstructGraphy(ParamLoopArray)
                Dim count2 As Integer = 1
                bCompose = False
                Dim i As Integer = 1
                ' Because the union is rebuilt after each absorption, new members are scanned too.
                ' i moves on only after a full scan absorbs nothing.
                While i <= Union.data.Count
                    Dim obj As GraphicsBlock = Union.data(i)
                    Dim ExtendLine As GraphicsBlock = LayerObjectClass.GetExtendLineArc(obj, 50)

                    Dim bflag As Boolean = False
                    Count1 = 1

                    While Count1 <= bzLineCol.Count
                        If TypeOf (bzLineCol(Count1)) IsNot PolyLineBlock Then
                            Count1 += 1
                        Else

                            ' Skips the line that started this group.
                            If Count = Count1 Then
                                Count1 += 1
                            Else
                                Dim Obj1 As GraphicsBlock = bzLineCol(Count1)
                                Dim ExtendLine1 As GraphicsBlock = LayerObjectClass.GetExtendLineArc(Obj1, 50)

                                If LayerObjectClass.IsIntersection(ExtendLine1, ExtendLine) Then
                                    ReDim Preserve ParamLoopArray(ParamLoopArray.Length)
                                    ParamLoopArray(ParamLoopArray.Length - 1) = Obj1
                                    ' Remove shifts the later items down by one, so Count1 is not
                                    ' incremented and the item that moved into this slot is
                                    ' checked next.
                                    bzLineCol.Remove(Count1)
                                    bCompose = True
                                    bflag = True

                                    If ParamLoopArray IsNot Nothing Then
                                        Union = LayerObjectClass.ConstructGraphy(ParamLoopArray)
                                    End If
                                Else
                                    Count1 += 1
                                End If
                            End If
                        End If

                    End While

                    If bflag = False Then
                        i += 1
                    End If
                End While
                If Union IsNot Nothing Then
                    BlockNameList.Add(Union)
                ElseIf ParamLoopArray IsNot Nothing Then
                    Union = LayerObjectClass.ConstructGraphy(ParamLoopArray)
                    BlockNameList.Add(Union)
                Else
                    BlockNameList.Add(line)
                End If

                ' When anything was absorbed, Count is not advanced, so the same index is
                ' processed again against the shrunken collection.
                If bCompose = True Then
                    Continue While
                End If
            End If
            Count += 1
        End While
        Return BlockNameList
    End Function

    '保存数据
    Public Sub SaveData(elementList As List(Of FamilyInstance))
        ' Without a level for the active view, nothing is recorded in the grid.
        Dim level = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        If level Is Nothing Then
            Return
        End If

        '判断在历史记录中的位置
        Dim IsSame = False
        ' There is one row per layer name. Converting the same layer again overwrites its count
        ' and id list instead of adding a row.
        For i = 0 To dgvHistory.Rows.Count - 1


            Dim layerName As String = dgvHistory.Rows(i).Cells("layername").Value.ToString()

            If layerName = BlockLayerName Then
                dgvHistory.Rows(i).Cells("count").Value = elementList.Count
                Dim idStr As String = Nothing
                For Each element In elementList
                    If idStr Is Nothing Then
                        ' Ids are joined with commas, for example "101,205". CreateModelLine
                        ' splits on the same separator. An empty list leaves the id cell Nothing.
                        idStr = element.Id.IntegerValue.ToString()
                    Else
                        idStr = idStr & "," & element.Id.IntegerValue.ToString()
                    End If
                Next

                dgvHistory.Rows(i).Cells("id").Value = idStr
                IsSame = True
                Exit For
            End If
        Next

        If IsSame = False Then
            ' A new row is numbered Rows.Count + 1, so with 3 rows the new row gets 4.
            Dim index As Integer = 1
            If dgvHistory.Rows IsNot Nothing AndAlso dgvHistory.Rows.Count > 0 Then
                index = dgvHistory.Rows.Count + 1
            End If
            Dim idStr As String = Nothing
            For Each element In elementList
                If idStr Is Nothing Then
                    idStr = element.Id.IntegerValue.ToString()
                Else
                    idStr = idStr & "," & element.Id.IntegerValue.ToString()
                End If
            Next
            ' The values follow the column order number, layername, count, id.
            dgvHistory.Rows.Add(index.ToString(), BlockLayerName, elementList.Count, idStr)
        End If

    End Sub
    '获取boundingBoxClass的集合数据
    Private Sub GetBoundBoxClassList()
        ' Returns without touching the list when there are no layers. BoundingBoxClassList then
        ' keeps its previous contents.
        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Return
        BoundingBoxClassList = New List(Of BoundingBoxClass)
        Dim len As Integer = ZLCol.Count
        For n = 1 To len
            Dim LayerName As String = ZLCol(n)
            ' Layers without block data in AllBlockLayerCol are skipped.
            If RevitDwgClass.AllBlockLayerCol.Contains(LayerName) = False OrElse
                RevitDwgClass.AllBlockLayerCol(LayerName) Is Nothing Then
                Continue For
            End If

            Dim BlockList As List(Of Collection) = Nothing

            BlockList = RevitDwgClass.AllBlockLayerCol(LayerName)
            Dim Col As Collection

            If BlockList Is Nothing OrElse BlockList.Count = 0 Then
                Continue For
            End If

            ' Each Collection is one block's elements. They become one union of their polylines
            ' and arcs, and its rectangle and origin give one BoundingBoxClass.
            For i As Integer = 0 To BlockList.Count - 1
                Dim Union As GraphicsBlock = Nothing
                Col = BlockList(i)
                Dim Obj As GraphicsBlock() = Nothing
                For j As Integer = 1 To Col.Count
                    Dim obj1 As GraphicsBlock = CADConvertClass.GetGraphyByElem(Col(j))
                    AnalyseZL(obj1, Obj)
                Next
                Union = LayerObjectClass.ConstructGraphy(Obj)
                Dim mbr As MBRDoubleVar = Nothing
                mbr = OverlayClass.GetMbrByAreaObj(Union)
                Dim orgin As PointDouble = ComponentMath.GetOriginPtByMbr(mbr)
                Dim BBClass = New BoundingBoxClass()
                ' Dividing by 304.8 turns drawing millimetres into Revit's internal feet. For
                ' example, 3048 becomes 10, and Z is fixed at 0.
                BBClass.Origt = New XYZ(orgin.X / 304.8, orgin.Y / 304.8, 0)
                BBClass.Mbr = mbr
                BBClass.Union = Union
                BBClass.LayerName = LayerName

                BoundingBoxClassList.Add(BBClass)

            Next

        Next
    End Sub

    '分析主轴线
    Private Sub AnalyseZL(obj As GraphicsBlock, ByRef Objs() As GraphicsBlock)

        ' Polylines and arcs are appended, growing the array by one each time. Other element types
        ' are ignored, and the array stays Nothing if none match.
        If TypeOf obj Is PolyLineBlock Then
            If Objs Is Nothing Then
                ReDim Objs(0)
            Else
                ReDim Preserve Objs(0 To Objs.Length)
            End If
            Objs(Objs.Length - 1) = obj
        ElseIf TypeOf obj Is ArcBlock Then

            If Objs Is Nothing Then
                ReDim Objs(0)
            Else
                ReDim Preserve Objs(0 To Objs.Length)
            End If
            Objs(Objs.Length - 1) = obj
        End If

    End Sub

    ''' <summary>
    ''' The order is required. Storage is created before InitializeData reads it, the history is
    ''' loaded before the grid is filled, and GetFamilyData sets treeView before GetCacheData and
    ''' AddHandler use it.
    ''' </summary>
    Private Sub BlockChangeMinForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '创建数据库
        CreatDatabase()
        '初始化数据
        InitializeData()
        Me.Text = FormName

        m_Handler.SetingClick(Me, Me.SplitZong)
        '设置需要以来的数据
        SetDependOnData()

        '初始化族与分类树及组合框
        GetFamilyData(False)
        GetCacheData()

        '设置铁匠铺历史数据
        SetDatagridViewData()

        ' Any change to the tree's Enabled state rebuilds the family tree in drop-down mode
        ' through SelectNode.
        AddHandler treeView.EnabledChanged, AddressOf SelectNode
    End Sub

    '获取缓存数据
    Private Sub GetCacheData()
        Dim dataList As List(Of String) = Nothing
        CacheData.TryGetValue(FormName, dataList)
        If dataList IsNot Nothing AndAlso dataList.Count > 0 Then
            ' A String argument uses the TreeNodeCollection key indexer, not a position. All five
            ' entries are read, which SetCacheData always writes together.
            treeView.SelectedNode = treeView.Nodes(dataList(0))
            cbtFamily.Text = dataList(1)
            cmbType.Text = dataList(2)
            cmbDependOn.Text = dataList(3)
            txbOffset.Text = dataList(4)
        End If
    End Sub
    '设置依赖选项数据
    Private Sub SetDependOnData()
        '------可以分割，任务名更改-------------------------------------
        If FormName = "StreerLampChangeMinForm" Then
            ' cmbDependOn_TextChanged and txbOffset_Leave compare against the second and third
            ' strings to enable the offset. Setting SelectedIndex to 0 fires TextChanged, which
            ' disables the offset box.
            cmbDependOn.Items.Add("按与路灯表面的垂线")
            cmbDependOn.Items.Add("按与路灯表面的垂线延长")
            cmbDependOn.Items.Add("按路灯插入点找房间")
            cmbDependOn.SelectedIndex = 0
        End If
    End Sub

    Public Sub GetOptionalFamilySymbol()
        '抽取可选族的清单
        Dim FamilySymbolList As List(Of Element) = New List(Of Element)
        ' Runs the same generic-model query as GetFamilySymbolList, which needs doc and FormName;
        ' Init sets FormName just before.
        FamilySymbolList = GetFamilySymbolList()
    End Sub

    '初始化族与分类树及组合框
    Private Sub GetFamilyData(ByVal dropDwon As Boolean)
        ' The handler is detached while the tree and combo text are rebuilt, so those programmatic
        ' text changes do not reload the type list. It is attached again at the end.
        RemoveHandler cbtFamily.TextChanged, AddressOf cbtFamily_TextChanged

        treeView = cbtFamily.TreeView

        Dim AllFamily As FilteredElementCollector = New FilteredElementCollector(doc)

        Dim FamilySymbolList As List(Of Element) = New List(Of Element)
        FamilySymbolList = GetFamilySymbolList()
        SetFamilySymbol(FamilySymbolList, dropDwon)
        ' In drop-down mode with the current family still present, the type list and its selection
        ' are left as they are.
        If dropDwon = False OrElse isUpdateSymbol = True Then
            FamilyValueChange(FamilySymbolList)
        End If
        '------设置值改变事件-
        AddHandler cbtFamily.TextChanged, AddressOf cbtFamily_TextChanged
    End Sub

    '增加族标记
    Public Sub AddFamilySymbol(ByRef FamilySymbolList As List(Of Element), ByVal Name As String)
        ' Appends every symbol of the named family. If the family is not found, the list is
        ' unchanged.
        Dim _family As Family = RevitCPUClass.GetFamily(Nothing, Name)

        If _family IsNot Nothing Then
            FamilySymbolList.AddRange(_family.GetFamilySymbolIds().Select(Function(id) doc.GetElement(id)))
        End If
    End Sub

    '设置族树形图
    Private Sub SetFamilySymbol(FamilySymbolList As List(Of Element), ByVal dropDwon As Boolean)
        ' Builds a two-level tree of category root and family name. There is one root per
        ' category, and no family name appears twice under a root, even when a family has several
        ' symbols.
        treeView.Nodes.Clear()
        isUpdateSymbol = True

        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then
            cbtFamily.Text = Nothing
            cbtFamily.SelectedText = Nothing
        Else
            ' Each Element is cast to FamilySymbol; GetFamilySymbolList returns only FamilySymbol
            ' elements.
            For Each fs As FamilySymbol In FamilySymbolList
                Dim strCategoryName As String = fs.Family.FamilyCategory.Name
                Dim strSymbolName As String = fs.FamilyName

                Dim root As TreeNode = New TreeNode()
                root.Text = strCategoryName

                Dim node As TreeNode = New TreeNode()
                node.Text = strSymbolName
                root.Nodes.Add(node)
                Dim bexist As Boolean = False

                For Each tnode As TreeNode In treeView.Nodes
                    If tnode.Text = strCategoryName Then
                        Dim bexist1 = False
                        For Each subTNode As TreeNode In tnode.Nodes
                            If subTNode.Text = strSymbolName Then
                                bexist1 = True
                            End If
                        Next
                        If bexist1 = False Then
                            tnode.Nodes.Add(node)
                        End If
                        bexist = True
                    End If
                Next
                ' In drop-down mode, a current combo text equal to "category:family" for any
                ' symbol keeps the existing selection.
                If dropDwon Then
                    Dim s1 As String = cbtFamily.Text
                    If s1 = strCategoryName & ":" & strSymbolName Then
                        isUpdateSymbol = False

                    End If

                End If
                If bexist = False Then
                    treeView.Nodes.Add(root)
                End If
                root.ExpandAll()
            Next
            If dropDwon = False OrElse isUpdateSymbol = True Then


                ' Otherwise the first root and its first child are selected, giving text in the
                ' form "category:family".
                treeView.SelectedNode = treeView.Nodes(0)
                cbtFamily.SelectedText = treeView.SelectedNode.Text & ":" & treeView.SelectedNode.Nodes(0).Text
                cbtFamily.Text = treeView.SelectedNode.Text & ":" & treeView.SelectedNode.Nodes(0).Text

            End If

        End If

    End Sub

    '设置铁匠铺历史记录数据
    Private Sub SetDatagridViewData()
        Dim level = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        If level Is Nothing Then
            Return
        End If
        ' Restored rows get number, layer and count only. BlockHistoryStorage holds no ids, so
        ' their id cell stays empty.
        If PHistoryList IsNot Nothing Then
            For Each item In PHistoryList
                dgvHistory.Rows.Add(item.Number, item.BlockName, item.BlockCount)
            Next
        End If
    End Sub

    Private Sub btnTiqu_Click(sender As Object, e As EventArgs) Handles btnTiqu.Click
        ' Without eligible symbols the form shows a message and closes. Otherwise it registers
        ' itself as the callback target and raises code 1.
        m_Handler.IsViewChange(doc.ActiveView)
        Dim FamilySymbolList As List(Of Element) = Nothing
        FamilySymbolList = GetFamilySymbolList()

        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then
            MessageBox.Show("没有符合条件的族可供选择", "提示")
            AnalogButton.AnalogButton.SetOk()
            Me.Close()
        Else
            AnalogButton.AnalogButton.SetOk()
            m_RevitHandler.mIObj = Me
            m_RevitHandler.EventRaise(1)
        End If
    End Sub

    '清空cad数据
    Private Sub CleraData()
        ' Empties the layer list and the block, group and layer caches held by RevitDwgClass
        ' before each extraction.
        If ZLCol IsNot Nothing Then
            ZLCol.Clear()
        End If
        If RevitDwgClass.AllBlockLayerCol IsNot Nothing Then
            RevitDwgClass.AllBlockLayerCol.Clear()
        End If
        If RevitDwgClass.CADGroupCol IsNot Nothing Then
            RevitDwgClass.CADGroupCol.Clear()
        End If
        If RevitDwgClass.m_AllLayerName IsNot Nothing Then
            RevitDwgClass.m_AllLayerName.Clear()
        End If
    End Sub

    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        m_Handler.SetingClick(Me, Me.SplitZong)
    End Sub
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
    End Sub
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Always returns False.
        Return False
    End Function
    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub
    Public Sub PickBoxChange(pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
    End Sub
#End Region


    Private Sub BlockChangeMinForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '每次关闭窗体是将ok键设置为弹起状态
        AnalogButton.AnalogButton.SetOk()
        '如果事件正在运行，将不关闭窗体
        If m_Handler.IsEventRun() Then
            ' Closing is refused while a handler event is still running.
            e.Cancel = True
            Return
        Else
            If Me.NonSymbol = False Then
                '缓存界面元素数据
                SetCacheData()
            End If

            '窗体关闭时如果有未提交的模型修改内容，这也提交
            m_Handler.EventRaise(EnumButtonType.Changemodel)
        End If
    End Sub

    '设置缓存数据
    Private Sub SetCacheData()
        Dim dataList As List(Of String) = Nothing

        ' The first save for a form name appends five entries. Later saves overwrite them by
        ' position.
        If CacheData.ContainsKey(FormName) Then
            dataList = CacheData(FormName)
        Else
            dataList = New List(Of String)
            CacheData.Add(FormName, dataList)
        End If
        If dataList IsNot Nothing AndAlso dataList.Count > 0 Then
            ' With an empty tree nothing is stored, and a new entry stays an empty list.
            ' GetCacheData skips an empty list.
            If treeView.Nodes Is Nothing OrElse treeView.Nodes.Count = 0 Then
                Return
            End If
            ' Stores the Index of the first root, which is "0".
            dataList(0) = treeView.Nodes(0).Index.ToString()
            dataList(1) = cbtFamily.Text
            dataList(2) = cmbType.Text
            dataList(3) = cmbDependOn.Text
            ' An empty offset is stored as "0".
            If String.IsNullOrEmpty(txbOffset.Text) Then
                dataList(4) = "0"
            Else
                dataList(4) = txbOffset.Text
            End If
        Else

            If treeView.Nodes Is Nothing OrElse treeView.Nodes.Count = 0 Then
                Return
            End If
            dataList.Add(treeView.Nodes(0).Index.ToString())
            dataList.Add(cbtFamily.Text)
            dataList.Add(cmbType.Text)
            dataList.Add(cmbDependOn.Text)
            If String.IsNullOrEmpty(txbOffset.Text) Then
                dataList.Add("0")
            Else
                dataList.Add(txbOffset.Text)
            End If
        End If
    End Sub
    '键按下事件，使不能通过键盘输入
    Private Sub cbtFamily_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbtFamily.KeyPress
        Dim isNumber As Boolean = True
        ' Marking every key press handled blocks typing, so values come only from the lists.
        e.Handled = True
    End Sub
    '键按下事件，使不能通过键盘输入
    Private Sub cmbType_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbType.KeyPress
        Dim isNumber As Boolean = True
        e.Handled = True
    End Sub
    '键按下事件，使不能通过键盘输入
    Private Sub cmbDependOn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbDependOn.KeyPress
        Dim isNumber As Boolean = True
        e.Handled = True
    End Sub
    '族改变，重绘
    Private Sub cbtFamily_TextChanged(sender As Object, e As EventArgs) Handles cbtFamily.TextChanged
        ' A family change re-queries the symbols and rebuilds the type list.
        FamilyValueChange(Nothing)
    End Sub

    Private Sub FamilyValueChange(ByVal FamilySymbolList As List(Of Element))
        If FamilySymbolList Is Nothing Then
            FamilySymbolList = GetFamilySymbolList()
        End If
        SetTypeValue(FamilySymbolList)
    End Sub

    '获取可选族符号
    Private Function GetFamilySymbolList() As List(Of Element)
        Dim AllFamily As FilteredElementCollector = New FilteredElementCollector(doc)

        Dim FamilySymbolList As List(Of Element) = Nothing
        ' For any other form name this returns Nothing, and callers check for Nothing.
        If FormName = "StreerLampChangeMinForm" Then
            FamilySymbolList = AllFamily.OfClass(GetType(FamilySymbol)) _
                             .OfCategory(BuiltInCategory.OST_GenericModel).ToElements()
            If FamilySymbolList.Count > 0 Then
                FamilySymbolList = FamilySymbolList.Where(Function(x) CType(x, FamilySymbol).Family.Name.Contains("路灯")).ToList()
            End If
        End If
        Return FamilySymbolList
    End Function

    '设置族类型值
    Private Sub SetTypeValue(FamilySymbolList As List(Of Element))
        ' Keyed by symbol name, holding only symbols whose "category:family" equals the combo
        ' text. A symbol name that appears twice keeps its first symbol.
        FamilySymbolDic = New Dictionary(Of String, FamilySymbol)

        ' The DataSource is cleared first, so a family without matching symbols leaves the type
        ' combo empty.
        cmbType.DataSource = Nothing
        If FamilySymbolList Is Nothing OrElse FamilySymbolList.Count = 0 Then
            Return
        Else
            Dim bs As BindingSource = New BindingSource

            For Each fs As FamilySymbol In FamilySymbolList
                Dim strCategoryName As String = fs.Family.FamilyCategory.Name
                Dim strSymbolName As String = fs.FamilyName
                If strCategoryName & ":" & strSymbolName = cbtFamily.Text Then
                    If FamilySymbolDic.ContainsKey(fs.Name) = True Then
                        Continue For
                    Else
                        FamilySymbolDic.Add(fs.Name, fs)
                    End If

                End If
            Next
            '族类型里有数据时
            If FamilySymbolDic.Count > 0 Then
                ' A BindingSource over the dictionary shows the keys and carries the FamilySymbol
                ' as the value. The first type is selected.
                bs.DataSource = FamilySymbolDic
                cmbType.DataSource = bs
                cmbType.DisplayMember = "Key"
                cmbType.ValueMember = "Value"
                cmbType.SelectedIndex = 0

            End If
        End If

        ' The family text is then rewritten from the tree selection: a root gives root:first
        ' child, and a child gives parent:child. If that changes the text while the handler is
        ' attached, the type list is rebuilt once more.
        If treeView.SelectedNode Is Nothing Then Return

        If treeView.SelectedNode.Parent Is Nothing Then
            cbtFamily.Text = treeView.SelectedNode.Text & ":" & treeView.SelectedNode.Nodes(0).Text
        Else
            cbtFamily.Text = treeView.SelectedNode.Parent.Text & ":" & treeView.SelectedNode.Text
        End If
    End Sub

    Private Sub SelectNode(sender As Object, e As EventArgs)
        GetFamilyData(True)
    End Sub

    Private Sub cmbDependOn_TextChanged(sender As Object, e As EventArgs) Handles cmbDependOn.TextChanged
        ' Every change of option resets the offset. Switching between the two enabled options sets
        ' it back to "0" and discards a typed value.
        If cmbDependOn.Text = "按路灯插入点找房间" OrElse cmbDependOn.Text = "按与路灯表面的垂线延长" Then
            txbOffset.Enabled = True
            txbOffset.Text = "0"
        Else
            txbOffset.Enabled = False
            txbOffset.Text = "不可用"
        End If

    End Sub

    Private Sub dgvHistory_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvHistory.CellDoubleClick

        If e.RowIndex = -1 OrElse e.ColumnIndex = -1 Then
            Return
        End If

    End Sub
    '功能：通过历史记录，生成基线方向的线
    '参数：行的索引
    '设计日期：2019.12.2
    Private Sub CreateModelLine(RowIndex As Integer)
        ' The id cell must hold a comma-separated list of integer ids. The previous preview lines
        ' are deleted before new ones are drawn.
        Dim indexID As String = dgvHistory.Rows(RowIndex).Cells("id").Value.ToString()
        Dim idList As List(Of String) = indexID.Split(","c).ToList()
        Dim tran = New Transaction(doc, "创建模型线")
        Dim collector As New FilteredElementCollector(doc)
        '删除所有的模型线
        DeleteModelCurve()
        ' The list is emptied only after DeleteModelCurve has removed the curves it references.
        ModelCurveList.Clear()
        For Each id As String In idList

            Dim ele As Element = doc.GetElement(New ElementId(CInt(id)))
            ' Ids whose elements no longer exist are skipped.
            If ele Is Nothing Then
                Continue For
            End If

            ' Model elements have an invalid owner view, so GetElement gives Nothing and
            ' BoundingBox returns the model-space box.
            Dim boundingBox As BoundingBoxXYZ = ele.BoundingBox(doc.GetElement(ele.OwnerViewId))

            Dim mbr As MBRDoubleVar = GetMbrByBoundingBox(boundingBox)
            Dim union As GraphicsBlock = CADCommGraphyClass.GetUnionGraphyByMbr(mbr)

            If union Is Nothing Then
                Continue For
            End If
            Dim curveArr = New CurveArray()


            ' Each outline edge becomes a line at the lamp's elevation, with millimetres converted
            ' back to feet.
            For Each obj In CType(union, UnionBlock).data
                Dim pcurve = CType(obj, PolyLineBlock)
                Dim curPoint As XYZ = CType(CType(ele, FamilyInstance).Location, LocationPoint).Point
                Dim pt1 As PointDouble
                Dim pt2 As PointDouble
                pcurve.GetBegEndPoint(pt1, pt2)
                Dim ptStart As XYZ = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, curPoint.Z)
                Dim ptEnd As XYZ = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, curPoint.Z)
                Dim line = Autodesk.Revit.DB.Line.CreateBound(ptStart, ptEnd)
                curveArr.Append(line)
            Next

            LineNewModelLine(curveArr)

        Next

    End Sub
    '通过box获取mbr
    Public Shared Function GetMbrByBoundingBox(ByVal BoundingBox1 As Autodesk.Revit.DB.BoundingBoxXYZ) As CadLib.MBRDoubleVar
        ' Converts feet to millimetres and drops Z. Min (1,2) and Max (3,4) give XMin 304.8, YMin
        ' 609.6, XMax 914.4 and YMax 1219.2.
        Dim mbr As New CadLib.MBRDoubleVar
        mbr.XMax = BoundingBox1.Max.X * 304.8
        mbr.YMax = BoundingBox1.Max.Y * 304.8
        mbr.XMin = BoundingBox1.Min.X * 304.8
        mbr.YMin = BoundingBox1.Min.Y * 304.8

        Return mbr
    End Function

    '删除集合中的所有模型线
    Private Sub DeleteModelCurve()
        If ModelCurveList Is Nothing OrElse ModelCurveList.Count = 0 Then
            Return
        End If
        ' Each curve is deleted in its own transaction. A curve that is already gone throws, the
        ' error is swallowed and the deletion is still committed.
        Dim tran = New Transaction(doc, "删除模型线")
        For Each cur In ModelCurveList
            For Each curve As ModelCurve In cur
                Try
                    tran.Start()
                    doc.Delete(curve.Id)
                Catch ex As Exception

                Finally
                    tran.Commit()
                End Try

            Next
        Next
    End Sub
    '创建模型线
    Private Sub LineNewModelLine(curveary As CurveArray)
        Dim level = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        Dim tran = New Transaction(doc)
        Dim ModelCurveArr As ModelCurveArray = Nothing

        Try
            tran.Start("CreateRevitLine")
        Catch ex As Exception
        Finally
            tran.Commit()
        End Try
        If ModelCurveArr Is Nothing Then
            Return
        End If
        Dim curveOverride As OverrideGraphicSettings = New OverrideGraphicSettings()
        For Each modelCurve In ModelCurveArr
            Try
                tran.Start()
                curveOverride =
                    doc.ActiveView.GetElementOverrides((CType(modelCurve, ModelCurve)).Id)
                curveOverride.SetProjectionLineColor(
                    New Autodesk.Revit.DB.Color(CType(255, Byte), CType(128, Byte), CType(128, Byte)))
                doc.ActiveView.SetElementOverrides(
                    CType(modelCurve, ModelCurve).Id, curveOverride)
            Catch ex As Exception

            Finally
                tran.Commit()
            End Try
        Next
        ' Arrays stored here are what DeleteModelCurve removes on the next redraw or on code 2.
        ModelCurveList.Add(ModelCurveArr)
    End Sub

    Private Sub BlockChangeMinForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Raises code 2 so ChangeModel deletes the preview lines after the window has closed.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(2)
    End Sub

    Private Sub btnTiQuBZ_Click(sender As Object, e As EventArgs)
        m_Handler.EventRaise(EnumButtonType.collectionBZ)
    End Sub

    Private Sub BlockChangeMainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Lets outside code close the form by setting isClose and changing visibility.
        If isClose = True Then
            Me.Close()
        End If
    End Sub

    '依据Json格式保存配置数据
    Private Sub CacheConfiguationData()
        ' The key combines the form name, the level name and a fixed suffix. For a level named F1
        ' it is "StreerLampChangeMinFormF1VentilDuctChangeMinFormId". InitializeData reads the
        ' same key.
        Dim level = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        Dim strJ As String = JsonConvert.SerializeObject(PHistoryList)
        ' level.Name throws when the active view has no level. ChangeBlockLayer catches that
        ' inside its save transaction.
        DataSaveClass.SetPropertyValue(FormName & level.Name & "VentilDuctChangeMinFormId", strJ)
    End Sub

    '缓存UI数据
    Private Sub CacheUIData()
        ' Rebuilds the list from the grid each time. The id column is not kept, so ids do not
        ' survive a save and reload.
        PHistoryList = New List(Of BlockHistoryStorage)
        For Each row As DataGridViewRow In dgvHistory.Rows
            Dim number As Integer = Convert.ToInt32(row.Cells("number").Value)
            Dim blockName = row.Cells("layername").Value.ToString()


            Dim blockCount = Convert.ToInt32(row.Cells("count").Value)
            Dim item As BlockHistoryStorage = New BlockHistoryStorage(number, blockName, blockCount)
            PHistoryList.Add(item)
        Next
    End Sub

    '初始化数据库，供后续数据存储
    Public Sub CreatDatabase()
        ' DataStorage creation changes the document, so it needs a transaction. On failure the
        ' error is shown and DataSaveClass is not replaced.
        Dim tran = New Transaction(doc, "创建中心数据库")
        Try
            tran.Start()
            DataSaveClass = New DataSaveInDataStorage(doc)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try
    End Sub

    '初始化数据
    Private Sub InitializeData()
        Dim level = RevitFloorClass.GetFloorLevel(doc, doc.ActiveView.GenLevel)
        ' History is separate for each level because the level name is part of the key.
        Dim strJ As String = DataSaveClass.GetProperValue(FormName & level.Name & "VentilDuctChangeMinFormId")
        '加载历史数据
        If Not String.IsNullOrWhiteSpace(strJ) Then

            PHistoryList = JsonConvert.DeserializeObject(Of List(Of BlockHistoryStorage))(strJ)

        Else
            ' A blank or missing entry starts an empty history.
            PHistoryList = New List(Of BlockHistoryStorage)

        End If
    End Sub

    Private Sub txbOffset_Leave(sender As Object, e As EventArgs) Handles txbOffset.Leave
        Dim strBase As String = Nothing
        strBase = cmbDependOn.Text
        If strBase = "按路灯插入点找房间" OrElse strBase = "按与路灯表面的垂线延长" Then
            ' When the value fails the number check, the text resets to "0" and focus returns to
            ' the box.
            Dim value As Boolean = RebarChange.InputTextDecideClass.NumberMatch(txbOffset.Text, 5, True, True)
            If value = False Then
                txbOffset.Text = "0"
                txbOffset.Focus()
            Else

            End If
        Else

        End If

    End Sub

    ''' <summary>
    ''' A plain record serialized with Json.NET. With no parameterless constructor, deserialization
    ''' uses this constructor and matches its parameter names to the properties.
    ''' </summary>
    Public Class BlockHistoryStorage

        Sub New(number As Integer, blockName As String, blockCount As Integer)
            Me.MNumber = number
            Me.MBlockName = blockName
            Me.MBlockCount = blockCount
        End Sub

        Private MNumber As Integer
        Private MBlockName As String
        Private MBlockCount As Integer

        Public Property Number As Integer
            Get
                Return MNumber
            End Get
            Set(value As Integer)
                MNumber = value
            End Set
        End Property

        Public Property BlockName As String
            Get
                Return MBlockName
            End Get
            Set(value As String)
                MBlockName = value
            End Set
        End Property

        Public Property BlockCount As Integer
            Get
                Return MBlockCount
            End Get
            Set(value As Integer)
                MBlockCount = value
            End Set
        End Property
    End Class
    '标记历史集合
    Public PHistoryList As List(Of BlockHistoryStorage)
    ''' <summary>
    ''' Created by CreatDatabase on load. It is read in InitializeData and written in
    ''' CacheConfiguationData.
    ''' </summary>
    Public DataSaveClass As DataSaveInDataStorage
    '设置角度
    Private Sub BtnSetAngle_Click(sender As Object, e As EventArgs) Handles BtnSetAngle.Click
        ' Raises code 3, which runs the pick-and-rotate loop in ChangeModel.
        m_RevitHandler.mIObj = Me
        m_RevitHandler.EventRaise(3)
    End Sub
    '拾取cad曲线
    Public Function PickDwgCurve() As Curve
        Dim uidoc As UIDocument = uiApp.ActiveUIDocument
        Dim sel As Autodesk.Revit.UI.Selection.Selection = uidoc.Selection
        Dim reference As Reference = Nothing


        ' A cancelled pick throws and is swallowed, leaving reference as Nothing.
        Try
            reference = sel.PickObject(ObjectType.PointOnElement,
                                       New ImportCadSelectFilter,
                                       "请选择需要进行同步的CAD曲线（无论在模型的哪个位置，都会自动移动至此图层")

        Catch ex As Exception

        End Try

        If reference Is Nothing Then
            Return Nothing
        End If

        '获取cad实例
        Dim CadImportInstance = TryCast(doc.GetElement(reference), ImportInstance)

        '获取cad实例中与Reference对应的几何对象
        Dim geoObj As GeometryObject = CadImportInstance.GetGeometryObjectFromReference(reference)

        Dim grs As GraphicsStyle = doc.GetElement(geoObj.GraphicsStyleId)
        '获取图层名称
        Dim layername As String = grs.GraphicsStyleCategory.Name
        '获取cad实例的变换矩阵
        Dim tf As Transform = CadImportInstance.GetTransform()

        ' Picked geometry that is neither a Curve nor a PolyLine gives Nothing.
        If Not TypeOf (geoObj) Is Curve AndAlso TryCast(geoObj, PolyLine) Is Nothing Then
            Return Nothing

        ElseIf TypeOf (geoObj) Is Curve Then
            ' The import transform moves the curve from drawing coordinates into model
            ' coordinates.
            Dim pcurve As Curve = CType(geoObj, Curve).CreateTransformed(tf)

            Return pcurve

        ElseIf TypeOf (geoObj) Is PolyLine Then
            Dim pcurve As PolyLine = TryCast(geoObj, PolyLine)
            pcurve = pcurve.GetTransformed(tf)

            Dim ptlist As List(Of XYZ) = pcurve.GetCoordinates()

            Dim pline As Curve = Nothing

            If ptlist.Count > 0 Then
                ' A polyline becomes a non-periodic Hermite spline through its transformed
                ' vertices.
                pline = HermiteSpline.Create(ptlist, False)
            End If

            Return pline

        End If
        Return Nothing

    End Function

    Private Sub chb_cloud_CheckedChanged(sender As Object, e As EventArgs) Handles chb_cloud.CheckedChanged

    End Sub
End Class
