' Turns CAD content linked into the active Revit view into cable trays, either for the whole view
' or for a picked box. Change is the main path. It clears the working collections, then GetBZ and
' AnalyseZF gather label texts and lines. GetBzWideAndHegith and IsMathBZ keep only size-shaped
' labels and build the width list, and GetZL and AnalyseZL group parallel tray edges and arcs per
' layer. Everything then goes to CableTrayChange. Init must supply the layer collections before
' GetBZ, GetZL or FormReLoad read them. Settings move between the text boxes, CableTrayRuleSetting
' and one comma-joined string in the document's data storage.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik
Imports System.Linq
Imports CadLib.CADOperate
Imports AnalogButton
Imports Newtonsoft.Json
Imports GraphicsMathLib
Imports RebarChange
Imports RebarChange.InputTextDecideClass
''' <summary>
''' The per-run state is bzTextCol, bzLineCol, LineDic, ArcDic, ArcList, DefaultWidth, Widths and
''' maxLen. GetBZ and GetZL fill it, CableTrayChane consumes it, and ColClear plus the resets in
''' Change and ChangeModel empty it again.
''' </summary>
Public Class CableTrayChangeForm
    Implements BaseFormInterFace, IModelChangeUpdata
    '暂存管线图层集合
    Private ZFCol As Microsoft.VisualBasic.Collection

    '暂存桥架图层集合
    Private ZLCol As Microsoft.VisualBasic.Collection

    '暂存所有图层
    Private AllLayerCol As Microsoft.VisualBasic.Collection

    '暂存CAD组
    Private CADGroupCol As Microsoft.VisualBasic.Collection

    '暂存框选范围
    Private PickedBox As PickedBox

    '保存line图层名称 
    Private LineDic As New Dictionary(Of String, Microsoft.VisualBasic.Collection)

    '保存Arc图层名称 
    Private ArcDic As New Dictionary(Of String, Microsoft.VisualBasic.Collection)
    ''' <summary>
    ''' Holds one arc per centre group. Only an arc that starts a new group in AnalyseZL is appended
    ''' here, and this list is what CableTrayChange receives.
    ''' </summary>
    Private ArcList As New List(Of CadLib.ArcBlock)

    ''' <summary>
    ''' Label texts are keyed by their rounded insertion point, so two texts at the same integer
    ''' position count once. GetBzWideAndHegith later removes any text that IsMathBZ rejects.
    ''' </summary>
    Private bzTextCol As New Collection
    ''' <summary>
    ''' Polylines found on label layers; they are passed to CableTrayChange without any filtering.
    ''' </summary>
    Private bzLineCol As New Collection
    Private isChange As Boolean
    Private zfList As New List(Of String)
    Private zLList As New List(Of String)

    ''' <summary>
    ''' Largest value in the width list. It starts at Double.MinValue so the first parsed width
    ''' always replaces it, and AnalyseZL uses it as the upper spacing limit when Widths is Nothing.
    ''' </summary>
    Dim maxLen As Double = Double.MinValue
    ''' <summary>
    ''' Built by IsMathBZ as the text box list followed by each label's left number. For example,
    ''' box "120,160" with labels "200x100" and "300x150" gives "120,160,200,300".
    ''' </summary>
    Dim DefaultWidth As String '默认宽度
    ''' <summary>
    ''' Split form of DefaultWidth. When it is not Nothing, AnalyseZL pairs edges only if their
    ''' spacing lies within 10 of one of these values.
    ''' </summary>
    Dim Widths As List(Of String) '宽度集合

    Public isNewForm As Boolean = False '第一次进入窗体的时候为true,退出为false
    Public isDataChange As Boolean = False '保存数据是否改变
    Public changeDataList As New List(Of PreviewDataClass)
    Public isPickBox As Boolean = False
    Public isAlter As Boolean = False
    Public isClose As Boolean = False
    Public changePreFrm As CableTrayChangPreviewFrm
    Public DataSaveClass As DataSaveInDataStorage
    ''' <summary>
    ''' Shared by every instance of the form. JudegeTextChange reads its sixth entry (index 5)
    ''' whenever the list is not empty.
    ''' </summary>
    Public Shared CableTrayCacheList As New List(Of Object)
    ''' <summary>
    ''' Set by InitializeData, overwritten from the controls by CacheUIData, and serialized by
    ''' CacheUIDataInDataStorage.
    ''' </summary>
    Public CableTrayRuleSettingClass As CableTrayRuleSetting

#Region "接口函数"
    ''' <summary>
    ''' This name is also the key under which Change stores the layer collections through
    ''' Cache.SaveCacheData.
    ''' </summary>
    ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
        Get
            Return "桥架"
        End Get
    End Property

    ''' <summary>
    ''' 窗体重新加载都是运行此函数
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
        ' Both list boxes are rebuilt from the collections supplied to Init, and then the handler
        ' is pointed at this form before CADChangeShow is raised.
        Load_listzf()
        Load_listzl()
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(RevitEventType.CADChangeShow)

    End Sub

    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange
        ' Box conversion needs at least one extracted tray layer, both in the list box and in
        ' ZLCol.
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取桥架图层", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        ' A box whose corners are less than 1 unit apart is ignored, with no message.
        If BaseComponet.CalcDistance(pickBox.Max, pickBox.Min) < 1 Then Exit Sub
        PickedBox = pickBox
        isPickBox = True
        Change(True)
    End Sub

    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
    End Sub

    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
        ' Whole-view conversion; the method returns False only when no tray layer has been
        ' extracted.
        If ListZL.Items.Count = 0 OrElse ZLCol.Count = 0 Then
            MsgBox("请先提取图层", MsgBoxStyle.Information, "提示")
            Return False
        End If
        isPickBox = False
        Change(False)
        Me.Focus()
        Return True
    End Function
#End Region


    ''' <summary>
    ''' When bn is True, only elements overlapping PickedBox are gathered. When IsContinuous is
    ''' True, the gathering block is skipped because ChangeModel mode 2 has already filled the
    ''' collections. The method stops early when IsViewChange rejects the view or when the view's
    ''' level has no level above it.
    ''' </summary>
    Private Sub Change(bn As Boolean, Optional IsContinuous As Boolean = False)
        If Not PubModule.m_Handler.IsViewChange(PubModule.m_doc.ActiveView) Then
            Exit Sub
        End If
        Dim baseFloor = RevitCPUClass.GetFloorLevel(PubModule.m_doc, PubModule.m_doc.ActiveView.GenLevel)
        If baseFloor Is Nothing Then Exit Sub
        ' A level above the view's level is required; without one the user is told to add it and
        ' nothing is converted.
        Dim topFloor = RevitCPUClass.GetNextFloorLevel(PubModule.m_doc, baseFloor)
        If topFloor Is Nothing Then
            TaskDialog.Show("提示", "请添加相应的楼层")
            Exit Sub
        End If
        Dim _ProgressBar = New MarqueeProgressClass
        Dim cableTrayCount = 0
        isClose = False
        isDataChange = False

        Try
            If Not IsContinuous Then
                ' DefaultWidth, Widths and maxLen are cleared so that label widths from an earlier
                ' run are not mixed into this one.
                DefaultWidth = Nothing
                Widths = Nothing
                maxLen = Double.MinValue
                ColClear()
                ' The order matters. GetBZ fills bzTextCol, and GetBzWideAndHegith filters it
                ' through IsMathBZ, which extends DefaultWidth. Only after that is the width list
                ' complete for GetZL, whose edge pairing reads Widths and maxLen.
                GetBZ(bn)
                GetBzWideAndHegith()
                If DefaultWidth IsNot Nothing Then
                    ' The list is split on ASCII commas, full-width commas and enumeration commas.
                    ' The comparison with maxLen converts each string implicitly, so
                    ' "120,160,1000" yields maxLen 1000. A non-numeric entry throws here and is
                    ' caught by the outer Catch.
                    Widths = DefaultWidth.Split(New Char() {","c, "，"c, "、"c}).ToList
                    For Each item In Widths
                        If maxLen > item Then Continue For
                        maxLen = item
                    Next
                Else
                    ' No label matched, so maxLen comes from the text box alone and Widths stays
                    ' Nothing. AnalyseZL then accepts any spacing from 20 to maxLen.
                    For Each item In txtDefaultWidth.Text.Split(New Char() {","c, "，"c, "、"c}).ToList
                        If maxLen > item Then Continue For
                        maxLen = item
                    Next
                End If
                GetZL(bn)
            End If

            ' Only box mode checks this: nothing on any extracted layer inside the box.
            If bn AndAlso LineDic.Count = 0 AndAlso bzTextCol.Count = 0 Then
                MsgBox("请窗选已提取图层", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            ' Box mode with labels inside but no tray edges.
            If bn AndAlso LineDic.Count = 0 AndAlso bzTextCol.Count > 0 Then
                MsgBox("请窗选已提取的桥架图层", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
            JudegeTextChange() '判断最大高度、最大长度、默认宽度，最大对齐方式，是否标红，绘制方式数据是否改变
            '数据保存
            CacheUIData()
            ' The settings are written in their own transaction. A failure is rolled back and
            ' reported, but the conversion below still runs.
            Dim trans As New Transaction(PubModule.m_doc, "保存数据")
            Try
                trans.Start()
                CacheUIDataInDataStorage()
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
            ' The form stays hidden during conversion; the Focus call at the end of the method
            ' brings it back.
            Me.Hide()
            cableTrayCount = CableTrayChane()
            ' The cache is saved from RevitDwgClass's collections, not from this form's fields.
            Cache.SaveCacheData(ClassName, RevitDwgClass.ZFCol, RevitDwgClass.ZLCol, RevitDwgClass.GJCol, RevitDwgClass.AllLayerCol, RevitDwgClass.CADGroupCol)
        Catch ex2 As Exception
            ' Any failure in the gathering or conversion shows the form again and opens the
            ' Reminder dialog with the exception text.
            Me.Focus()
            Me.Visible = True
            Reminder(ex2.Message.ToString() & ex2.StackTrace())
        Finally
        End Try
        Me.Focus()
    End Sub

    Private Sub GetBzWideAndHegith()
        ' The loop runs backwards because removing an item by index from a 1-based Collection
        ' shifts the later items. Each text kept here has already appended its left number to
        ' DefaultWidth.
        For index = bzTextCol.Count To 1 Step -1
            Dim textObj As CadLib.TextObjectBlock = CType(bzTextCol(index), CadLib.TextObjectBlock)
            If Not IsMathBZ(textObj.TextStr) Then bzTextCol.Remove(index)
        Next
    End Sub

    ''' <summary>
    ''' This check has a side effect: every accepted text appends to DefaultWidth. It normalizes
    ''' "*", "X" and "×" to "x", takes up to five characters on each side of the first "x", and
    ''' strips non-digits. For "CT300x150", indexx is 5, so Left is Substring(0,5) = "CT300", which
    ''' becomes "300", and right is "150".
    ''' </summary>
    Private Function IsMathBZ(name As String) As Boolean '符合查询图纸标注尺寸格式
        name = name.Replace("*", "x")
        name = name.Replace("X", "x")
        name = name.Replace("×", "x")
        If Not name.Contains("x") Then Return False
        Dim indexx = name.IndexOf("x")
        Dim Left As String
        If indexx - 5 > 0 Then
            Left = name.Substring(indexx - 5, 5)
        Else
            Left = name.Substring(0, indexx)
        End If
        Dim right As String
        ' When five characters or fewer follow the "x", the whole remainder is taken instead.
        If name.Length - 1 > indexx + 5 Then
            right = name.Substring(indexx + 1, 5)
        Else
            right = name.Substring(indexx + 1)
        End If
        Left = Regex.Replace(Left, "[^0-9]+", "") '过滤非數字
        right = Regex.Replace(right, "[^0-9]+", "") '过滤非數字
        ' Both sides must keep at least one digit, so "x200" or "Ax" is rejected.
        If String.IsNullOrEmpty(Left) OrElse String.IsNullOrEmpty(right) Then Return False
        ' The left side is compared numerically after implicit conversion, so any left part of 19
        ' or less rejects the text.
        If Left < 20 Then Return False '排除文字标注桥架高度H400W200
        If DefaultWidth Is Nothing Then
            ' The first accepted label seeds DefaultWidth with the text box list, so the box
            ' widths stay in Widths alongside the label widths.
            DefaultWidth = txtDefaultWidth.Text & "," & Left
        Else
            DefaultWidth = DefaultWidth & "," & Left
        End If
        Return True
    End Function


    '打开窗体提示
    Private Sub Reminder(ByVal message As String)
        Dim Dialog As New TaskDialog("提示 ")
        ' The dialog shows the exception text followed by fixed advice on re-saving and relinking
        ' the drawing.
        Dialog.MainContent = message & vbCrLf & "当前图纸可能导致构件无法识别 " & vbCrLf & "建议处理方式：" & vbCrLf & "1、用天正软件打开图纸→命令栏输入快捷键""txdc""→保存并重新链接CAD" & vbCrLf & "2、用CAD软件打开图纸→新建dwg图形→将原CAD图纸复制到新建dwg图形中→保存并重新链接CAD" & vbCrLf & "3、用CAD软件打开图纸→选择""另存为""2007及以下dwg格式→保存并重新链接CAD。"
        Dialog.AddCommandLink(TaskDialogCommandLinkId.CommandLink1, " 视频教程")
        Dim Result = Dialog.Show()
        ' Choosing the command link starts the system handler for a fixed web address.
        If TaskDialogResult.CommandLink1 = Result Then
            System.Diagnostics.Process.Start("https://course.example/cable-tray-video")
        End If
    End Sub


    Private Function CableTrayChane() As Integer
        Dim cableTrayChangeClass As New CableTrayChange
        ' The collected labels, label lines, grouped edges, arcs and this form are handed over
        ' first; the settings follow through Info.
        cableTrayChangeClass.CableTrayInit(bzTextCol, bzLineCol, LineDic, ArcList, Me)
        Dim Type As String = Nothing
        ' The type is "Double" or "Single" depending on the radio buttons, and stays Nothing if
        ' neither is checked.
        If rbDouble.Checked Then
            Type = "Double"
        ElseIf rbSingle.Checked Then
            Type = "Single"
        End If
        ' When no label matched, the conversion receives the text box list as it stands.
        If DefaultWidth Is Nothing Then
            DefaultWidth = txtDefaultWidth.Text
        End If
        cableTrayChangeClass.Info(cmbAligning.Text, txtMaxLen.Text, txtMaxHeight.Text, DefaultWidth, cbRed.Checked, Type)
        cableTrayChangeClass.ChangeCableTray()

        Return 0
    End Function

    ''' <summary>
    ''' This does not reset DefaultWidth, Widths or maxLen; Change and ChangeModel reset those
    ''' separately.
    ''' </summary>
    Private Sub ColClear()
        bzLineCol.Clear()
        bzTextCol.Clear()
        LineDic.Clear()
        ArcDic.Clear()
        ArcList.Clear()
    End Sub

    ''' <summary>
    ''' Each tray layer present in AllLayerCol is converted to graphics, keeping only elements
    ''' overlapping the box in box mode. The kept elements are analysed longest first, so long edges
    ''' start groups before shorter ones try to join them.
    ''' </summary>
    Private Sub GetZL(bn As Boolean)
        If ZLCol Is Nothing OrElse ZLCol.Count = 0 Then Exit Sub
        Dim ZLColCount As Integer = ZLCol.Count
        For j = 1 To ZLColCount
            Dim layerName As String = ZLCol.Item(j)
            ' Layers missing from AllLayerCol, or mapped to Nothing, are skipped.
            If (Not AllLayerCol.Contains(layerName)) OrElse AllLayerCol.Item(layerName) Is Nothing Then Continue For
            If Not bn Then
                Dim col As Microsoft.VisualBasic.Collection = Nothing
                If (AllLayerCol.Count <> 0) Then col = CType(AllLayerCol.Item(layerName), Collection)

                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim graList = New List(Of CadLib.GraphicsBlock)
                Dim colCount As Integer = col.Count
                For k = 1 To colCount
                    Dim graphy As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(col(k))
                    If graphy Is Nothing Then Continue For
                    graList.Add(graphy)
                Next
                '逐个分析管线图层元素
                For Each graphy In graList.OrderByDescending(Function(x) x.CalcLen()).ToList
                    AnalyseZL(graphy, layerName)
                Next
            Else
                Dim col = CType(AllLayerCol.Item(layerName), Microsoft.VisualBasic.Collection)
                If col Is Nothing OrElse col.Count = 0 Then Continue For

                Dim graList = New List(Of CadLib.GraphicsBlock)
                Dim colCount As Integer = col.Count
                For k = 1 To colCount
                    Dim oneSelect As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(col(k))
                    ' The picked box is rebuilt as a diagonal line from Min to Max so that its
                    ' bounding rectangle matches the picked area; this is recomputed for each
                    ' element.
                    Dim line As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim mbr = CADConvertClass.GetGraphyByElem(line).DblMbr
                    If OverlayClass.IsGraphyOverMbr(oneSelect, mbr) Then
                        graList.Add(oneSelect)
                        '逐个分析管线图层元素
                    Else
                        '图形不包含
                    End If
                Next
                For Each graphy In graList.OrderByDescending(Function(x) x.CalcLen()).ToList
                    AnalyseZL(graphy, layerName)
                Next

            End If


        Next

    End Sub


    ''' <summary>
    ''' Polylines of length 60 or more become edge shapes from their first two points. An edge joins
    ''' the first group on the same layer that holds a parallel, non-crossing edge at an accepted
    ''' spacing; otherwise it starts a new group. Arcs are grouped by shared centre, and union
    ''' blocks are unpacked and handled member by member.
    ''' </summary>
    Private Sub AnalyseZL(obj As CadLib.GraphicsBlock, layerName As String)
        If TypeOf obj Is CadLib.PolyLineBlock Then
            If obj.CalcLen() < 60 Then Exit Sub '小于60的直线不解析
            Dim tem As New CableTrayLineShape
            tem.id += 1
            tem.pt1 = CType(obj, CadLib.PolyLineBlock).ps(0)
            tem.pt2 = CType(obj, CadLib.PolyLineBlock).ps(1)
            tem.Angle = CType(ComponentMath.GetLineAngle(CType(obj, CadLib.PolyLineBlock).ps(0), CType(obj, CadLib.PolyLineBlock).ps(1)), Double)
            tem.lineObj = CType(obj, CadLib.PolyLineBlock)

            '追加到管线集合
            Dim tpt1 As New CadLib.PointDouble
            Dim tpt2 As New CadLib.PointDouble
            ' Both edges are put into the same endpoint order before their angles and projection
            ' are compared.
            ComponentMath.OrderLine(tem.pt1, tem.pt2) 'line首先按坐标排序
            For Each keyname As String In LineDic.Keys
                ' Only groups from the edge's own layer are searched, so edges on different layers
                ' never pair.
                If layerName <> keyname Then Continue For
                Dim current = LineDic(keyname)
                Dim CountM = current.Count
                For kk = 1 To CountM
                    Dim curCol = DirectCast(current(kk), Microsoft.VisualBasic.Collection)
                    Dim ColCount = curCol.Count
                    For h = 1 To ColCount
                        tpt1 = DirectCast(curCol(h), CableTrayLineShape).pt1
                        tpt2 = DirectCast(curCol(h), CableTrayLineShape).pt2
                        Dim comObj As CadLib.PolyLineBlock = DirectCast(curCol(h), CableTrayLineShape).lineObj

                        ComponentMath.OrderLine(tpt1, tpt2)

                        '判断角度  插入
                        Dim Angle1 = CType(ComponentMath.GetLineAngle(tpt1, tpt2), Double)
                        Dim Angle2 = CType(ComponentMath.GetLineAngle(tem.pt1, tem.pt2), Double)

                        ' Edges that intersect an existing edge are never paired with it.
                        If LayerObjectClass.IsIntersection(comObj, tem.lineObj) Then Continue For
                        '判断两条平行线
                        If Not CADComponentMath.CalcProjectTwoLine(tem.pt1, tem.pt2, tpt1, tpt2, 0.02, Math.PI * 1 / 180) Then Continue For
                        Dim ldist = ComponentMath.GetTwoObjDist(comObj, tem.lineObj)

                        Dim isEqualWidth As Boolean = False
                        If Widths IsNot Nothing Then
                            For Each widthNum In Widths
                                ' With Widths {120,160,200} and a spacing of 195, |200−195| = 5 is
                                ' below 10, so the edge joins. A spacing of 180 matches no width
                                ' and is skipped.
                                If Math.Abs(widthNum - ldist) < 10 Then
                                    isEqualWidth = True
                                    Exit For
                                End If
                            Next
                            If Not isEqualWidth Then Continue For
                        Else
                            ' Without a width list, and with maxLen 1000, a spacing of 15 is
                            ' rejected and a spacing of 400 is accepted.
                            If ldist < 20 OrElse ldist > maxLen Then Continue For
                        End If

                        ' The edge joins the first matching group and the method returns, so it is
                        ' never compared with later groups.
                        curCol.Add(tem)
                        Exit Sub
                    Next
                Next
            Next

            ' No match was found, so the edge becomes a new group of its own in this layer's list,
            ' and the layer entry is created on first use.
            Dim t As New Microsoft.VisualBasic.Collection
            t.Add(tem)

            '不存在直线保存集合则添加图层
            Dim ltem As New Microsoft.VisualBasic.Collection
            If Not LineDic.ContainsKey(layerName) Then
                ltem = New Microsoft.VisualBasic.Collection
                LineDic.Add(layerName, ltem)
            Else
                ltem = LineDic(layerName)
            End If
            ltem.Add(t)

        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim tmpArc As New CableTrayArcShape
            tmpArc.id += 1
            tmpArc.OriginPt = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            tmpArc.Radius = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' The angles are mirrored and swapped. An arc from 30 to 90 becomes 270 to 330.
            tmpArc.StartAngle = 360 - CType(obj, CadLib.ArcBlock).EndAng
            tmpArc.EndAngle = 360 - CType(obj, CadLib.ArcBlock).StartAng
            tmpArc.arcObj = CType(obj, CadLib.ArcBlock)


            ' Unlike lines, arcs are matched across every layer in ArcDic, against the centre of
            ' each group's first arc only.
            For Each keyName As String In ArcDic.Keys
                Dim cur = ArcDic(keyName)
                For j = 1 To cur.Count
                    Dim oneCol = DirectCast(cur(j), Microsoft.VisualBasic.Collection)
                    Dim tmpPt As CadLib.PointDouble = DirectCast(oneCol.Item(1), CableTrayArcShape).OriginPt
                    If Not ComponentMath.IsSamePoint(tmpArc.OriginPt, tmpPt) Then Continue For
                    oneCol.Add(tmpArc)
                    Exit Sub
                Next
            Next

            Dim t As New Microsoft.VisualBasic.Collection
            t.Add(tmpArc)

            Dim ltem As New Microsoft.VisualBasic.Collection
            If Not ArcDic.ContainsKey(layerName) Then
                ltem = New Microsoft.VisualBasic.Collection
                ArcDic.Add(layerName, ltem)
            Else
                ltem = ArcDic(layerName)
            End If
            ltem.Add(t)
            ' Only an arc that opens a new centre group reaches ArcList; arcs that joined an
            ' existing group are kept in ArcDic alone.
            ArcList.Add(tmpArc.arcObj)
        ElseIf TypeOf obj Is CadLib.UnionBlock Then
            Dim graList = New List(Of CadLib.GraphicsBlock)
            ' Union members are read 1-based and analysed longest first under the union's layer
            ' name.
            Dim slectedCount = CType(obj, CadLib.UnionBlock).data.Count
            For i = 1 To slectedCount
                graList.Add(CType(obj, CadLib.UnionBlock).data(i))
            Next
            '逐个分析管线图层元素
            For Each obj In graList.OrderByDescending(Function(x) x.CalcLen()).ToList
                AnalyseZL(obj, layerName)
            Next
        End If
    End Sub

#Region "判断是否标注,存入list"
    ''' <summary>
    ''' Texts become labels and polylines become label lines; other graphic types are ignored.
    ''' </summary>
    Private Sub AnalyseZF(obj As CadLib.GraphicsBlock)
        If TypeOf obj Is CadLib.TextObjectBlock Then
            Dim t As CadLib.TextObjectBlock = CType(obj, CadLib.TextObjectBlock)
            ' CInt rounds to the nearest integer, so X = 1234.6 and Y = 50.2 give the key
            ' "1235x50". The key uses the original insertion point because CreatTextBlock moves X
            ' and Y afterwards.
            Dim Key = CInt(t.X) & "x" & CInt(t.Y)
            If bzTextCol.Contains(Key) Then Exit Sub
            CreatTextBlock(t)
            CADChangeBase.Replaced(t)
            bzTextCol.Add(t, Key)
        ElseIf TypeOf obj Is CadLib.PolyLineBlock Then
            bzLineCol.Add(obj)
        End If

    End Sub

    ''' <summary>
    ''' Replaced runs first, because the VB ByRef property argument writes the normalized text back
    ''' to TextStr. The width of the text's outline is then measured and used as the text length
    ''' along its angle. The text's X and Y are moved to the midpoint of that segment, and its
    ''' DblMbr becomes the segment's bounding box.
    ''' </summary>
    Private Sub CreatTextBlock(ByRef textobj As CadLib.TextObjectBlock)
        Dim tSize As New SizeF
        Dim rect As RectangleF
        Using gp As New Drawing2D.GraphicsPath, ff As New FontFamily("arial")
            Replaced(textobj.TextStr)
            gp.AddString(textobj.TextStr, ff, CInt(2), 200, New PointF(0, 0), StringFormat.GenericDefault)
            rect = gp.GetBounds()
        End Using
        Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble(textobj.X, textobj.Y)
        ' The measured outline width is used directly as a drawing length from the insertion
        ' point.
        Dim pt2 As CadLib.PointDouble = ComponentMath.GetExtendPt(pt1, textobj.Angle, rect.Width)
        Dim centerPt = CADComponentMath.GetCenterPtByLine(pt1, pt2)
        textobj.X = centerPt.X
        textobj.Y = centerPt.Y
        Dim block As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(pt1, pt2)
        textobj.DblMbr = block.DblMbr
    End Sub




    ''' <summary>
    ''' Several single characters are rewritten into "%%nnn" codes so later matching sees one form.
    ''' The last three replacements also trim surrounding whitespace.
    ''' </summary>
    Private Shared Sub Replaced(ByRef str As String)
        str = str.Replace("\U+0084", "%%132") '将直径符号替换成识别编号"%%132"
        str = str.Replace(ChrW(&HE532), "%%132") '将直径符号替换成识别编号"%%132"
        str = str.Replace(ChrW(&HE533), "%%133") '将符号替换成识别编号"%%133"
        str = str.Replace(ChrW(&HE530), "%%132") '将直径符号替换成识别编号"%%132"
        str = str.Replace(ChrW(&H84), "%%132") '将直径符号替换成识别编号"%%132"
        str = str.Replace(ChrW(&H99), "%%132").Trim() '将符号替换成识别编号"%%132"
        str = str.Replace(ChrW(&H82), "%%130").Trim() '将角度符号替换成识别编号"%%130'
        str = str.Replace(ChrW(&H85), "%%133").Trim() '将正负公差符号替换成识别编号"%%133"
    End Sub

#End Region


#Region "提取标注"
    ''' <summary>
    ''' Each label layer present in AllLayerCol is scanned. Whole-view mode takes every convertible
    ''' element, and box mode keeps elements whose area bounding box overlaps the picked box. ZFCol
    ''' is read without a Nothing check, so Init must have run.
    ''' </summary>
    Private Sub GetBZ(bn As Boolean)
        Dim ZFColCount As Integer = ZFCol.Count
        For j = 1 To ZFColCount
            Dim layerName As String = ZFCol.Item(j)
            If (Not AllLayerCol.Contains(layerName)) OrElse AllLayerCol.Item(layerName) Is Nothing Then
                Continue For
            End If

            If Not bn Then
                Dim col As Microsoft.VisualBasic.Collection = Nothing
                If (AllLayerCol.Count <> 0 AndAlso AllLayerCol.Contains(layerName)) Then col = CType(AllLayerCol.Item(layerName), Microsoft.VisualBasic.Collection)

                If col Is Nothing OrElse col.Count = 0 Then Continue For
                Dim colCount As Integer = col.Count
                For k = 1 To colCount
                    Dim graphy As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(col(k))
                    If graphy Is Nothing Then Continue For
                    AnalyseZF(graphy)

                Next
            Else
                Dim col As Microsoft.VisualBasic.Collection = CType(AllLayerCol.Item(layerName), Microsoft.VisualBasic.Collection)
                If col Is Nothing OrElse col.Count = 0 Then Continue For

                Dim colCount As Integer = col.Count
                For k = 1 To colCount
                    Dim oneSelect As CadLib.GraphicsBlock = CADConvertClass.GetGraphyByElem(col(k))
                    If oneSelect Is Nothing Then Continue For


                    ' Elements with no area bounding box are skipped in box mode.
                    Dim ThirdMbr As CadLib.MBRDoubleVar = OverlayClass.GetMbrByAreaObj(oneSelect)
                    If ThirdMbr Is Nothing Then Continue For

                    Dim line As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(PickedBox.Min, PickedBox.Max)
                    Dim mbr = CADConvertClass.GetGraphyByElem(line).DblMbr

                    If OverlayClass.IsMbrOver(ThirdMbr, mbr) Then
                        '逐个分析图形
                        AnalyseZF(oneSelect)

                    Else

                        '框中不存在图形
                    End If

                Next

            End If

        Next

    End Sub
#End Region


#Region "list事件添加选中项到list最后一行"
    '初始化,程序加载时执行一次
    Public Sub Init(ZFCol As Microsoft.VisualBasic.Collection, ZLCol As Microsoft.VisualBasic.Collection, AllLayerCol As Microsoft.VisualBasic.Collection, CADGroupCol As Microsoft.VisualBasic.Collection)
        ' The caller's collection objects are stored by reference, not copied.
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.AllLayerCol = AllLayerCol
        Me.CADGroupCol = CADGroupCol
    End Sub

    '加载管线标注listbox
    Private Sub Load_listzf()
        ' The list box and zfList are rebuilt from ZFCol. When the cbShow box is checked, the
        ' layer visibility event is raised for this form.
        ListZF.Items.Clear()
        Dim currentList = New List(Of String)
        If (ZFCol IsNot Nothing) Then
            For Each item As String In ZFCol
                ListZF.Items.Add(item)
                currentList.Add(item)
            Next item
        End If

        If (PublicMethod.EqualList(Of String)(currentList, zfList)) Then
            isNewForm = True
            zfList = currentList
        End If
        If cbShow.Checked Then
            '影藏图层
            PubModule.m_RevitHandler.mIObj = Me
            PubModule.m_RevitHandler.EventRaise(RevitEventType.LayerVisibleAndTagCreate)
        End If
    End Sub


    '加载管线图层listbox
    Private Sub Load_listzl()
        ' Same steps as Load_listzf, applied to the tray layers and zLList.
        ListZL.Items.Clear()
        Dim currentList = New List(Of String)
        If (ZLCol IsNot Nothing) Then
            For Each item As String In ZLCol
                ListZL.Items.Add(item)
                currentList.Add(item)
            Next item
        End If

        If (PublicMethod.EqualList(Of String)(currentList, zLList)) Then
            isNewForm = True
            zLList = currentList
        End If
        If cbShow.Checked Then
            '影藏图层
            PubModule.m_RevitHandler.mIObj = Me
            PubModule.m_RevitHandler.EventRaise(RevitEventType.LayerVisibleAndTagCreate)
        End If

    End Sub
#End Region


    '提取标注
    Private Sub BtnGetZF_Click(sender As Object, e As EventArgs) Handles BtnGetZF.Click
        PubModule.m_Handler.EventRaise(EnumButtonType.btnGetBZ)
    End Sub
    '提取管线
    Private Sub BtnGetZL_Click(sender As Object, e As EventArgs) Handles BtnGetZL.Click
        PubModule.m_Handler.EventRaise(EnumButtonType.btnGetGX)
    End Sub

    '删除管线标注
    Private Sub BtnDelZF_Click(sender As Object, e As EventArgs) Handles BtnDelZF.Click
        AnalogButton.AnalogButton.SetOk() '让窗体高亮
        If ListZF.SelectedIndex < 0 Then Exit Sub
        ' Nothing happens unless an item is selected. After any delete, isNewForm is set.
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.btnDelDZBZ)
        isNewForm = True

    End Sub

    '删除管线图层
    Private Sub BtnDelZL_Click(sender As Object, e As EventArgs) Handles BtnDelZL.Click
        AnalogButton.AnalogButton.SetOk() '让窗体高亮
        If ListZL.SelectedIndex < 0 Then Exit Sub
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.btnDelDZBZ)
        isNewForm = True

    End Sub

    '删除标注所有
    Private Sub BtnDelZfAll_Click(sender As Object, e As EventArgs) Handles BtnDelZfAll.Click
        ' Deletes every label layer through the handler, without needing a selection.
        m_Handler.deleteListBox(ListZF, RevitDwgClass.ZFCol, EnumButtonType.btnDelALLBZ)
        isNewForm = True
    End Sub

    '删除图层所用
    Private Sub BtnDelZLAll_Click(sender As Object, e As EventArgs) Handles BtnDelZLAll.Click
        m_Handler.deleteListBox(ListZL, RevitDwgClass.ZLCol, EnumButtonType.btnDelALLBZ)
        isNewForm = True
    End Sub



    '一键转化
    Private Sub BtnChange_Click(sender As Object, e As EventArgs) Handles BtnChange.Click
        PubModule.m_Handler.EventRaise(EnumButtonType.btnSoildByArea)
    End Sub


    '框选转化
    Private Sub BtnSelect_Click(sender As Object, e As EventArgs) Handles BtnSelect.Click
        AnalogButton.AnalogButton.SetOk() '让窗体高亮
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(RevitEventType.PickBoxChange)

    End Sub


    Private Sub BtnClose_Click(sender As Object, e As EventArgs)
        PubModule.m_Handler.EventRaise(EnumButtonType.Close)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        PubModule.m_Handler.SetingClick(Me, SplitZong)
    End Sub

    '窗体关闭
    Private Sub CableTrayChangeForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        AnalogButton.AnalogButton.SetOk() '让窗体高亮
        ' While a handler event is still running, closing is cancelled.
        If PubModule.m_Handler.IsEventRun() Then
            e.Cancel = True
            Exit Sub
        End If
        ' The preview form is closed and the current control values are copied into the settings.
        ' They are not written to storage here.
        If changePreFrm IsNot Nothing AndAlso Not changePreFrm.IsDisposed Then changePreFrm.Close()
        CacheUIData()

        PubModule.m_RevitHandler.mIObj = Me
        ' The model-change registration for this form is removed before the handler's Close event.
        PubModule.m_RevitHandler.EventRaise(RevitEventType.IModelChangeDelete)
        PubModule.m_Handler.EventRaise(EnumButtonType.Close)
    End Sub


    Private Sub CableTrayChangeForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The storage object must exist before InitializeData reads from it. The defaults set here
        ' come first, so stored values can override the width, height, length, aligning and red
        ' settings. The radio choice is not stored and always starts as double.
        CreatDatabase()
        FormReLoad()
        rbDouble.Checked = True
        cbRed.Checked = True
        cmbAligning.Items.Add("底部对齐")
        cmbAligning.Items.Add("顶部对齐")
        cmbAligning.Items.Add("中心对齐")
        cmbAligning.SelectedIndex = 0
        InitializeData()
        isChange = False
        PubModule.m_Handler.SetingClick(Me, SplitZong)

    End Sub

    '最大连通距离
    Private Sub txtMaxLen_Leave(sender As Object, e As EventArgs) Handles txtMaxLen.Leave
        '正则数字及小数保留三位小数
        Dim Tmp = InputTextDecideClass.NumberMatch(txtMaxLen.Text, 4)
        ' NumberMatch is called with 4; on failure the box falls back to 1000 and keeps focus.
        If Not Tmp Then
            txtMaxLen.Text = 1000
            txtMaxLen.Focus()
            Exit Sub
        End If
    End Sub

    'txtMaxHeight最大高度(mm)::
    Private Sub txtMaxHeight_Leave(sender As Object, e As EventArgs) Handles txtMaxHeight.Leave
        '正则数字及小数保留三位小数
        Dim Temp = InputTextDecideClass.NumberMatch(txtMaxHeight.Text, 4)
        ' On failure the box falls back to 200, which differs from the CableTrayRuleSetting
        ' default of 300.
        If Not Temp Then
            txtMaxHeight.Text = 200
            txtMaxHeight.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub txtDefaultWidth_Leave(sender As Object, e As EventArgs) Handles txtDefaultWidth.Leave
        '正则数字及小数保留三位小数
        If String.IsNullOrEmpty(txtDefaultWidth.Text) OrElse txtDefaultWidth.Text = "0" Then
            MsgBox("请输入大于0的整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
            txtDefaultWidth.Text = "120,160,200,250,320,400,500,600,800,1000"
            txtDefaultWidth.Focus()
        End If
        txtDefaultWidth.Text = txtDefaultWidth.Text
        Dim items() As String = txtDefaultWidth.Text.Split(New Char() {","c, "，"c, "、"c})
        For i As Integer = 0 To items.Length - 1
            ' Every item must be numeric without ".", "-" or "+". For "120,abc", the whole box is
            ' reset to the fixed list at the first bad item.
            If Not IsNumeric(items(i)) OrElse items(i).Contains(".") OrElse items(i).Contains("-") OrElse items(i).Contains("+") Then
                MsgBox("输入的数据不是整数，设置为默认值", MsgBoxStyle.Information, "错误信息")
                txtDefaultWidth.Text = "120,160,200,250,320,400,500,600,800,1000"
                txtDefaultWidth.Focus()
                Exit For
            End If
        Next
    End Sub


#Region "高度文本框只能输入数字"
    ''' <summary>
    ''' One handler serves both the length box and the height box.
    ''' </summary>
    Private Sub txtMaxHeight_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxLen.KeyPress, txtMaxHeight.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.NumberIntPlus) '数字大于0的整数
    End Sub

#End Region
    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint
        e.Graphics.DrawRectangle(Pens.Gray, New System.Drawing.Rectangle(2, 2, Panel2.Width - 4, Panel2.Height - 4))
    End Sub

    Private Sub Panel2_MouseClick(sender As Object, e As MouseEventArgs) Handles Panel2.MouseClick
        BtnChange.Select()
    End Sub

    Private Sub SplitZong_Panel1_MouseClick(sender As Object, e As MouseEventArgs) Handles SplitZong.Panel1.MouseClick
        '设置当前窗体焦点
        BtnChange.Select()
    End Sub

    Private Sub TabControl1_MouseClick(sender As Object, e As MouseEventArgs) Handles TabControl1.MouseClick
        BtnChange.Select()
    End Sub
    Private Sub txtDefaultWidth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDefaultWidth.KeyPress
        ' Typing allows floating-point characters, but the Leave handler still rejects any item
        ' containing ".".
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.FushChar) '可输入浮点数
    End Sub
    Private Sub CableTrayChangeForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' When isClose is True, the form closes on any show or hide. Change sets isClose back to
        ' False.
        If isClose Then Me.Close()
    End Sub


    Private Sub JudegeTextChange()
        ' Any edit made to the three settings boxes marks isDataChange.
        If txtDefaultWidth.Modified Then
            isDataChange = True
        End If
        If txtMaxHeight.Modified Then
            isDataChange = True
        End If
        If txtMaxLen.Modified Then
            isDataChange = True
        End If
        If CableTrayCacheList.Count > 0 Then
            ' The stored value at index 5 is compared with the radio buttons: 1 with double or 2
            ' with single sets isNewForm.
            If CType(CableTrayCacheList(5), Integer) = 1 AndAlso rbDouble.Checked = True Then
                isNewForm = True
            ElseIf CType(CableTrayCacheList(5), Integer) = 2 AndAlso rbSingle.Checked = True Then
                isNewForm = True
            End If
        End If

    End Sub


    Private Sub cbShow_CheckedChanged(sender As Object, e As EventArgs) Handles cbShow.CheckedChanged
        PubModule.m_RevitHandler.mIObj = Me
        PubModule.m_RevitHandler.EventRaise(RevitEventType.LayerVisibleAndTagCreate)
    End Sub
    ''' <summary>
    ''' Mode 1 does nothing, mode 2 runs repeated box conversion, modes 3 and 4 refresh layer
    ''' visibility, and mode 5 saves the settings.
    ''' </summary>
    Public Sub ChangeModel(obj As Object) Implements FuncIxreVik.IModelChangeUpdata.ChangeModel
        '1为连续提取
        '2为连续转化

        If CInt(obj) = 1 Then
        ElseIf CInt(obj) = 2 Then
            If Not PubModule.m_Handler.IsViewChange(PubModule.m_doc.ActiveView) Then
                Exit Sub
            End If
            ' These values are reset once before the loop. DefaultWidth, Widths and maxLen then
            ' grow across every box picked in this session.
            DefaultWidth = Nothing
            Widths = Nothing
            maxLen = Double.MinValue
            Dim IsFirst = True
            Dim IsChangeShow = False
            ' The loop only ends through an exception. An exception from PickBox itself (isPicked
            ' still False) leaves the loop and proceeds to conversion. Any later exception shows
            ' Reminder and returns without converting.
            Do
                Dim isPicked As Boolean = False
                Try
                    Dim pickbox = RevitDwgClass.PickBox()
                    isPicked = True
                    If pickbox IsNot Nothing Then
                        ' A degenerate box is skipped and picking resumes.
                        If BaseComponet.CalcDistance(pickbox.Max, pickbox.Min) < 1 Then
                            Continue Do
                        End If
                        PickedBox = pickbox
                        If ListZL.Items.Count = 0 Then
                            MsgBox("请先提取管线图层", MsgBoxStyle.Information, "提示")
                            Continue Do
                        End If
                        isPickBox = True
                        ' Collections are cleared only before the first box, so labels and edges
                        ' from every box accumulate.
                        If IsFirst Then
                            ColClear()
                            IsFirst = False
                        End If

                        ' This follows the same gathering order as Change, because GetZL depends
                        ' on the width list that GetBZ and GetBzWideAndHegith produce.
                        GetBZ(True)
                        GetBzWideAndHegith()
                        If DefaultWidth IsNot Nothing Then
                            Widths = DefaultWidth.Split(New Char() {","c, "，"c, "、"c}).ToList
                            For Each item In Widths
                                If maxLen > item Then Continue For
                                maxLen = item
                            Next
                        Else
                            For Each item In txtDefaultWidth.Text.Split(New Char() {","c, "，"c, "、"c}).ToList
                                If maxLen > item Then Continue For
                                maxLen = item
                            Next
                        End If

                        GetZL(True)
                        IsChangeShow = True
                    End If
                Catch ex As Exception
                    If Not isPicked Then Exit Do
                    Reminder(ex.Message.ToString() & ex.StackTrace())
                    Exit Sub
                End Try
            Loop
            If IsChangeShow Then
                ' IsContinuous is True, so Change skips gathering and converts everything
                ' accumulated above.
                Change(True, True)
            End If
        ElseIf CInt(obj) = 3 OrElse CInt(obj) = 4 Then
            PublicMethod.LayerVisibleAndTagCreate(2, cbShow.Checked)
        ElseIf CInt(obj) = 5 Then
            ' The settings are saved on request in their own transaction. A failure is rolled back
            ' and reported.
            Dim trans As New Transaction(PubModule.m_doc, "保存数据")
            Try
                trans.Start()
                CacheUIDataInDataStorage()
                trans.Commit()
            Catch ex As Exception
                trans.RollBack()
                MsgBox(ex.StackTrace & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' These are the defaults used when the storage holds no saved string.
    ''' </summary>
    Public Class CableTrayRuleSetting
        Public maxHeight As Double = 300
        Public maxLength As Double = 1000
        Public aligning As String = "底部对齐"
        Public isRed As Boolean = True
        Public defaultWidth As String = "100, 200, 300, 400, 500, 600, 700, 800, 900, 1000"
    End Class
#Region "数据保存"
    Public Sub CreatDatabase()
        Dim trans As New Transaction(PubModule.m_doc, "生成数据集")
        Try
            trans.Start()
            ' If this fails, DataSaveClass stays Nothing, and InitializeData then falls back to
            ' the defaults.
            DataSaveClass = New DataSaveInDataStorage(PubModule.m_doc)
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
            MsgBox(ex.StackTrace & ex.Message)
        End Try

    End Sub
    Private Sub InitializeData()
        Dim str As String = If(DataSaveClass Is Nothing, "", DataSaveClass.GetProperValue("桥架转化设置"))
        If str = "" Then
            CableTrayRuleSettingClass = New CableTrayRuleSetting
            Exit Sub
        End If
        ' The stored format is maxHeight, maxLength, aligning, isRed, then the widths. For
        ' example, "300,1000,底部对齐,True,120,160" gives defaultWidth "120,160". The widths are
        ' rejoined with ASCII commas.
        Dim dataList = str.Split(",").ToList
        Dim secondaryElevationList = dataList.GetRange(4, dataList.Count - 4)
        ' Each field is converted implicitly from text, so "True" or "False" becomes the Boolean,
        ' and a malformed number throws.
        CableTrayRuleSettingClass = New CableTrayRuleSetting With {.maxHeight = dataList(0), .maxLength = dataList(1), .aligning = dataList(2), .isRed = dataList(3), .defaultWidth = String.Join(",", secondaryElevationList)} '将数据缓存缓存在cache中
        If CableTrayRuleSettingClass.isRed = True Then
            cbRed.Checked = True
        Else
            cbRed.Checked = False
        End If
        txtMaxHeight.Text = CableTrayRuleSettingClass.maxHeight.ToString
        txtDefaultWidth.Text = CableTrayRuleSettingClass.defaultWidth.ToString
        txtMaxLen.Text = CableTrayRuleSettingClass.maxLength.ToString
        cmbAligning.Text = CableTrayRuleSettingClass.aligning.ToString
    End Sub
    Private Sub CacheUIDataInDataStorage()
        ' The fields are written in the same order InitializeData reads them back.
        Dim DataSaving As String = CableTrayRuleSettingClass.maxHeight & "," & CableTrayRuleSettingClass.maxLength & "," & CableTrayRuleSettingClass.aligning & "," & CableTrayRuleSettingClass.isRed & "," & CableTrayRuleSettingClass.defaultWidth
        DataSaveClass.SetPropertyValue("桥架转化设置", DataSaving)


    End Sub
    Private Sub CacheUIData()
        ' Text converts implicitly to Double, so a non-numeric box throws here.
        CableTrayRuleSettingClass.maxHeight = txtMaxHeight.Text
        CableTrayRuleSettingClass.maxLength = txtMaxLen.Text
        CableTrayRuleSettingClass.aligning = cmbAligning.Text
        CableTrayRuleSettingClass.isRed = cbRed.Checked
        CableTrayRuleSettingClass.defaultWidth = txtDefaultWidth.Text
    End Sub
#End Region

End Class
