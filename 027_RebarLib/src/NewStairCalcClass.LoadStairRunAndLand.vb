' Gathers the geometry and parameter data that the stair rebar calculation needs from a Revit
' stair: its runs, its landings, and the beams or walls around them. Runs and landings are read
' through GetRunAttribute and GetLandAttribute and stored in VB Collections keyed by element id
' string, while stair girders go into a dictionary keyed by integer element id. Lengths are
' converted from Revit's internal feet to millimetres with the factor 304.8 and mostly rounded to
' whole millimetres. GetRunAttribute also writes class-level fields such as tmHou, tbHou and
' strudDeep, so their values come from the last run it accepted. Landing data depends on rotation
' angles already stored in angCol, which LoadStairRoateValue fills, and on allGirderList and
' allWallList.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports RebarEngine
Imports RebarFunc
Imports RevitGeometryLib
Imports RevitLib
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class NewStairCalcClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Platform slab thickness in millimetres, taken from the run type only when its platform type
    ''' is "现浇". Otherwise it keeps its previous value, so it reflects the last run whose type had
    ''' that setting.
    ''' </summary>
    Private tmHou As Double

    ''' <summary>
    ''' Adds one GirderInfoClass for each beam or wall that FilterComponentsByBox finds around ele,
    ''' keyed by integer element id. An element is added only if it has a LocationCurve and both its
    ''' solid and its top and bottom outlines can be built; anything else is skipped without a
    ''' message.
    ''' </summary>
    Public Sub LoadStairGirder(ByVal ele As Autodesk.Revit.DB.Element, tempGirderList As List(Of Autodesk.Revit.DB.Element), ByRef IntersectEleDic As Dictionary(Of Integer, GirderInfoClass), typeName As String)
        '获取梯梁
        Dim girderList = FilterComponentsByBox(ele, tempGirderList)
        '梯梁初步过滤
        For Each girderEle As Element In girderList
            ' Elements already in the dictionary are skipped, because Dictionary.Add throws on a
            ' duplicate key; this lets repeated calls share one dictionary.
            If IntersectEleDic.ContainsKey(girderEle.Id.IntegerValue) Then
                Continue For
            End If
            Dim location = girderEle.Location
            If TypeOf location Is LocationCurve Then
                '构造梯梁实体框
                Dim cboxSolid = GraphicOperation.ConstructSolid(girderEle)
                If cboxSolid Is Nothing Then
                    Continue For
                End If
                ' ply and height stay 0 when typeName is neither "楼面梁" nor "墙".
                Dim ply As Double = 0
                Dim height As Double = 0
                '获取梁配筋实体高和宽
                If typeName = "楼面梁" Then
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girderEle, height, ply, Nothing)
                ElseIf typeName = "墙" Then
                    ' CInt rounds the wall thickness to the nearest integer, with halves going to
                    ' the even number.
                    ply = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, girderEle))
                    Dim btElevation, tpElevation As Double
                    ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, girderEle, btElevation, tpElevation)
                    ' height is the bottom elevation minus the top elevation, exactly as returned,
                    ' rounded to a whole number.
                    height = Math.Round(btElevation - tpElevation)
                End If
                Dim dataList As Collection = Nothing
                Dim girderName As String = RevitDBOClass.GetPropertyValue(girderEle, "结构类型", m_doc)
                dataList = RebarDbClass.LoadRebarData(m_doc, girderEle)
                Dim topLayer As GraphicsBlock = Nothing
                Dim dwLayer As GraphicsBlock = Nothing
                Dim dwLayerElevation As Double = 0
                Dim tpLayerElevation As Double = 0
                GraphicOperation.GetSolidTopAndDownGraphy(cboxSolid, topLayer, dwLayer, dwLayerElevation, tpLayerElevation)
                ' Without both outlines no footprint can be chosen, so the element is dropped.
                If topLayer Is Nothing OrElse dwLayer Is Nothing Then
                    Continue For
                End If
                Dim girderAcobj As GraphicsBlock
                girderAcobj = dwLayer
                ' The larger of the two outlines becomes the footprint, and the bottom one wins a
                ' tie; for example, a top area of 0.24 against a bottom area of 0.30 keeps the
                ' bottom layer.
                If topLayer.CalcArea() > dwLayer.CalcArea() Then
                    girderAcobj = topLayer
                End If
                Dim girderInfo As GirderInfoClass = New GirderInfoClass(girderEle, ply, height, cboxSolid, dataList, girderAcobj, dwLayerElevation, tpLayerElevation)
                '将梯梁信息放入字典
                IntersectEleDic.Add(girderEle.Id.IntegerValue, girderInfo)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills runCol with StairRunClass objects and landCol with StairLandClass objects, both keyed
    ''' by element id string and both in projected-length order. The landing step relies on
    ''' GetLandAttribute, so angCol must already hold an angle for every landing.
    ''' </summary>
    Public Sub LoadStairRunAndLand(ByVal ele As Autodesk.Revit.DB.Element, ByRef runCol As Collection, ByRef landCol As Collection)
        Dim tempParamClassCol As Collection = Nothing
        ' tempParamClassCol holds saved names and notes keyed by element id string and is queried
        ' with Contains below, so this load has to leave a collection in it.
        RebarFunc.StairDataClass.Load_tbl_stair_info_ByHost(ele.Id.IntegerValue, tempParamClassCol)
        If TypeOf ele Is Stairs Then
            '获取楼梯的梯段和平台数据
            Dim runid_list As List(Of ElementId) = CType(CType(ele, Stairs).GetStairsRuns, List(Of ElementId))
            Dim landid_list As List(Of ElementId) = CType(CType(ele, Stairs).GetStairsLandings, List(Of ElementId))
            ' Sorting happens before numbering, so the 1-based index i given to each run below
            ' follows the ascending projected length.
            OrderStairRun(runid_list, "上楼方向梯段投影长度")
            OrderStairRun(landid_list, "方向梯段投影长度")
            '获取梯段数据
            Dim runCount = runid_list.Count
            runCol = New Collection
            '获取梯段信息
            For i = 1 To runCount
                Dim runid = runid_list(i - 1)
                Dim run = m_doc.GetElement(runid)

                Dim runClass As StairRunClass = Nothing
                Dim errorInfo As String = ""
                ' The first run that fails validation ends the whole load: runCol becomes Nothing,
                ' the message is shown, and landCol is left unassigned.
                If Not GetRunAttribute(runid, runClass, errorInfo) Then
                    runCol = Nothing
                    PubModule.CalDoc.JudgeBox(errorInfo, Me.CBase)
                    Exit Sub
                End If
                ''设置梯段名称
                Dim sdParam As StairPropertyClass = Nothing
                ' A saved property is reused with its no overwritten by the current position;
                ' otherwise the run gets the default name "z" and an empty note.
                If tempParamClassCol.Contains(runid.ToString) Then
                    sdParam = CType(tempParamClassCol(runid.ToString), StairPropertyClass)
                    sdParam.no = i
                Else
                    sdParam = New StairPropertyClass(i, runid.IntegerValue, "z", "")
                End If
                runClass.value = sdParam.name
                runClass.note = sdParam.note
                runCol.Add(runClass, runid.ToString, , )
            Next
            landCol = New Collection
            '获取平台数据
            Dim landCount = landid_list.Count
            For i = 1 To landCount
                Dim landid = landid_list(i - 1)
                Dim landClass As StairLandClass = Nothing
                ' GetLandAttribute reads angCol(landid.ToString), so a landing without a stored
                ' angle throws here.
                GetLandAttribute(landid, landClass)
                '加载平台的参数
                Dim paraDic As Dictionary(Of String, String) = Nothing
                Dim axisCol As Collection = Nothing
                ' The per-landing parameter dictionary and axis collection are loaded separately
                ' and attached after the geometry.
                RebarFunc.StairDataClass.Load_tbl_stair_parameter_data(landid.IntegerValue, paraDic, axisCol)
                landClass.paraDic = paraDic
                landClass.axisCol = axisCol
                landCol.Add(landClass, landid.ToString, , )
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sorts element ids in ascending order of a length parameter, converted to whole millimetres.
    ''' For example, 1.2 ft becomes 365.76 and rounds to 366, while 0.5 ft becomes 152.4 and rounds
    ''' to 152, giving the order [152, 366]. Lists with zero or one item are left as they are.
    ''' </summary>
    Private Sub OrderStairRun(ByRef listRun As List(Of ElementId), column As String)
        If listRun.Count <= 1 Then
            Exit Sub
        End If
        Dim tArr(listRun.Count - 1) As Double
        Dim colTemp As New Collection
        ' Any exception, such as a missing parameter or two ids whose rounded lengths share the
        ' same Collection key, makes the method return with the list in its original order.
        Try
            For i = 0 To listRun.Count - 1
                Dim ele = Func.PubModule.doc.GetElement(listRun(i))
                ' Parameter feet are multiplied by 304.8 to get millimetres and then rounded, so
                ' values less than 0.5 mm apart tie.
                Dim tempX = RevitVersionClass.GetElemParameter(ele, column).AsDouble * 304.8
                Dim tempXCul = Math.Round(tempX)
                tArr(i) = tempXCul
                ' The rounded value string is the only link from a sorted number back to its id.
                colTemp.Add(listRun(i), tempXCul.ToString,)
            Next
        Catch ex As Exception
            Return
        End Try
        ' An exchange sort that leaves tArr in ascending order.
        For i = 0 To tArr.Length - 2
            For j = i + 1 To tArr.Length - 1
                If tArr(i) > tArr(j) Then
                    Dim tValue As Double = tArr(i)
                    tArr(i) = tArr(j)
                    tArr(j) = tValue
                End If
            Next
        Next
        ' The caller's list variable is replaced, because listRun is ByRef.
        listRun = New List(Of Autodesk.Revit.DB.ElementId)
        For Each value As Double In tArr
            Dim tId = CType(colTemp(CStr(value)), ElementId)
            listRun.Add(tId)
        Next

    End Sub
    ''' <summary>
    ''' Builds name data only, with no geometry: runs and landings are numbered in the order Revit
    ''' returns them and keyed by their 1-based position string.
    ''' </summary>
    Public Sub LoadStairRunAndLand(ByVal ele As Autodesk.Revit.DB.Element, ByRef attributeCol As Collection)
        attributeCol = New Collection
        Dim tempParamClassCol As Collection = Nothing
        RebarFunc.StairDataClass.Load_tbl_stair_info_ByHost(ele.Id.IntegerValue, tempParamClassCol)
        ' For a non-Stairs element, attributeCol comes back as an empty collection.
        If TypeOf ele Is Stairs Then
            '获取楼梯的梯段和平台数据
            Dim runid_list As List(Of ElementId) = CType(CType(ele, Stairs).GetStairsRuns, List(Of ElementId))
            Dim landid_list As List(Of ElementId) = CType(CType(ele, Stairs).GetStairsLandings, List(Of ElementId))
            '获取梯段数据
            Dim runCount = runid_list.Count
            Dim runCol As New Collection
            '获取梯段信息
            For i = 1 To runCount
                Dim runid = runid_list(i - 1)

                '设置梯段名称
                Dim sdParam As StairPropertyClass = Nothing
                If tempParamClassCol.Contains(runid.ToString) Then
                    sdParam = CType(tempParamClassCol(runid.ToString), StairPropertyClass)
                    sdParam.no = i
                Else
                    sdParam = New StairPropertyClass(i, runid.IntegerValue, "z", "")
                End If
                runCol.Add(sdParam, CStr(i), , )
            Next
            '获取平台数据
            Dim landColumn As New Collection
            Dim landCount = landid_list.Count
            For i = 1 To landCount
                Dim landid = landid_list(i - 1)
                Dim landClass As StairPropertyClass = Nothing
                If tempParamClassCol.Contains(landid.ToString) Then
                    landClass = CType(tempParamClassCol(landid.ToString), StairPropertyClass)
                    landClass.no = i
                Else
                    ' Landings without a saved property are named "PT" followed by their position,
                    ' e.g. "PT2".
                    landClass = New StairPropertyClass(i, landid.IntegerValue, "PT" & CStr(i), "")
                End If
                landColumn.Add(landClass, CStr(i), , )
            Next
            ' Callers retrieve the two sub-collections by the keys "runProperty" and
            ' "landProperty".
            attributeCol.Add(runCol, "runProperty", , )
            attributeCol.Add(landColumn, "landProperty", , )
        End If
    End Sub
    ''' <summary>
    ''' Computes a rotation angle for every landing of the stair and stores it in angCol under the
    ''' landing id string. angCol must already exist.
    ''' </summary>
    Public Sub LoadStairRoateValue(ByVal ele As Autodesk.Revit.DB.Element, ByRef angCol As Collection, Optional lineRunCol As Collection = Nothing, Optional HeightCol As Collection = Nothing)
        If TypeOf ele Is Autodesk.Revit.DB.Architecture.Stairs Then
            ' Run lines and height data are built only when the caller did not pass them. A
            ' lineRunCol created here stays local to this call, because the parameter is ByVal.
            If lineRunCol Is Nothing Then
                lineRunCol = New Collection
                GetStairRunLine(m_doc, ele, lineRunCol)
            End If
            If HeightCol Is Nothing Then
                RebarFunc.StairDataClass.GetStairsGraphicsParameters(ele, HeightCol, Nothing)
            End If
            '获取平台角度
            Dim landIdList As List(Of Autodesk.Revit.DB.ElementId) = CType(ele, Autodesk.Revit.DB.Architecture.Stairs).GetStairsLandings.ToList
            For Each landid As ElementId In landIdList
                Dim landEle = CType(m_doc.GetElement(landid), Autodesk.Revit.DB.Architecture.StairsLanding)
                Dim rAng = RebarFunc.StairDataClass.CalcStairsLandingRoateAng(landEle, lineRunCol, HeightCol)
                ' A VB Collection cannot overwrite a key and Add throws on an existing one, so an
                ' old angle is removed before the new one is added.
                If angCol.Contains(landid.ToString) Then
                    angCol.Remove(landid.ToString)
                End If
                angCol.Add(rAng, landid.ToString, , )
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reads one run into runClass and returns False with a message in explain when a required size
    ''' rounds to zero millimetres. Heights, widths and lengths are stored in millimetres, while
    ''' BaseElevation stays in feet.
    ''' </summary>
    Public Function GetRunAttribute(ByVal stairRunId As Autodesk.Revit.DB.ElementId, ByRef runClass As StairRunClass, Optional ByRef explain As String = "") As Boolean
        runClass = New StairRunClass
        Dim stairRun = CType(m_doc.GetElement(stairRunId), StairsRun)
        Dim bh As Double = stairRun.BaseElevation
        ' ActualRunWidth is converted from feet to millimetres and rounded.
        Dim tdWidth = Math.Round(stairRun.ActualRunWidth * 304.8)
        Dim tdHeight = Math.Round(RevitVersionClass.GetElemParameter(stairRun, "Rise").AsDouble * 304.8)
        Dim curve = stairRun.GetStairsPath
        Dim len As Double = 0
        Dim breakCurve As GraphicsBlock = Nothing
        If curve IsNot Nothing Then
            ' len is the sum of the approximate lengths of the path segments, in millimetres and
            ' unrounded; for example, segments of 3 ft and 1 ft give 914.4 + 304.8 = 1219.2.
            Dim curveEr = curve.GetCurveLoopIterator
            Do While curveEr.MoveNext
                len += curveEr.Current.ApproximateLength * 304.8
                '切断
                Dim cc As Curve = curveEr.Current
                ' Only lines and arcs are added to breakCurve; other curve types add to len only.
                If TypeOf cc Is Line Then
                    Dim line = CType(cc, Line)
                    Dim cur As New Collection
                    cur.Add(line)
                    Graphics2D.GetGraphyByObjCol(cur, breakCurve)
                ElseIf TypeOf cc Is Arc Then
                    Dim arc = CType(cc, Arc)
                    Dim arcCol As New Collection
                    arcCol.Add(arc)
                    Graphics2D.GetGraphyByObjCol(arcCol, breakCurve)
                End If
            Loop
        End If

        Dim tbHeight As Double = Math.Round(RevitVersionClass.GetElemParameter(stairRun, "踏板高度").AsDouble * 304.8)
        Dim tbWidth As Double = Math.Round(RevitVersionClass.GetElemParameter(stairRun, "踏板宽度").AsDouble * 304.8)
        ' The riser count is parsed from the parameter's display string with CInt.
        Dim tbCount = CInt(RevitVersionClass.GetElemParameter(stairRun, "实际踢面数").AsValueString)
        Dim coverCount As Integer = 0

        '平台是否修改踏步
        Dim IsTmBeg As Boolean = False
        Dim IsTmEnd As Boolean = False
        ' Both yes/no parameters count as set only when their integer value is 1.
        If RevitVersionClass.GetElemParameter(stairRun, "平台贴踏步").AsInteger = 1 Then
            IsTmBeg = True
        End If
        If RevitVersionClass.GetElemParameter(stairRun, "平台贴踏步-2").AsInteger = 1 Then
            IsTmEnd = True
        End If
        '获取梯段梁宽度和高度
        Dim tiDeep As Double = 0
        ' Every type parameter named "架步梁高" is checked, so the last match wins; tiDeep stays 0
        ' when none exists.
        For Each para As Parameter In m_doc.GetElement(stairRun.GetTypeId).Parameters
            If para.Definition.Name = "架步梁高" Then
                tiDeep = Math.Round(para.AsDouble * 304.8)
            End If
        Next
        ' The checks run in this order, and only the first zero value found sets explain.
        If tbHeight = 0 Then
            explain = "id为" & stairRunId.ToString & "的梯段标高为0毫米，无法进行配筋。"
        ElseIf tbWidth = 0 Then
            explain = "id为" & stairRunId.ToString & "的梯段踏板高为0毫米，无法进行配筋。"
        ElseIf tdHeight = 0 Then
            explain = "id为" & stairRunId.ToString & "的梯段宽度为0毫米，无法进行配筋。"
        ElseIf tdWidth = 0 Then
            explain = "id为" & stairRunId.ToString & "的梯段踏板宽度为0毫米，无法进行配筋。"
        End If
        ' explain must come in empty, because any non-empty text on return makes the function
        ' return False, including text the caller passed in.
        If explain.Length > 0 Then
            Return False
        End If
        '获取梯段中心线
        Dim tdSolid = GetStairRunSolid(stairRun)
        Dim tdTopMidObjs As Dictionary(Of Double, GraphicsBlock()) = GetStairRunMidTopObjs(tdSolid)

        ' runClass is filled only after validation passes. The class fields set after it come from
        ' the run's type and are overwritten by each accepted run.
        runClass.BaseElevation = bh
        runClass.len = len
        runClass.stairRun = stairRun
        runClass.tdHeight = tdHeight
        runClass.tdWidth = tdWidth
        runClass.tbHeight = tbHeight
        runClass.tbWidth = tbWidth
        runClass.tbCount = tbCount
        runClass.StrudDeep = tiDeep
        runClass.IsTmBeg = IsTmBeg
        runClass.IsTmEnd = IsTmEnd
        runClass.solid = tdSolid
        runClass.midTopDic = tdTopMidObjs


        '获取框架梁参数
        Dim girderFrameAttribute = m_doc.GetElement(stairRun.GetTypeId)
        '梯梁板厚
        tbHou = Math.Round(RevitVersionClass.GetElemParameter(girderFrameAttribute, "梯梁板厚").AsDouble * 304.8)
        '梯梁主筋边距
        edgeLength = Math.Round(RevitVersionClass.GetElemParameter(girderFrameAttribute, "梯梁主筋边距").AsDouble * 304.8)
        '梁保护层厚度
        Dim ltyaObj = RevitVersionClass.GetElemParameter(girderFrameAttribute, "梁保护层厚度").AsValueString
        ' ltqyName changes only when the cover text contains "PA结构" together with C=15, C=20 or
        ' C=36, tested in that order; otherwise it keeps its previous value.
        If ltyaObj.Contains("PA结构") Then
            If ltyaObj.Contains("C=15") Then
                ltqyName = "C=15"
            ElseIf ltyaObj.Contains("C=20") Then
                ltqyName = "C=20"
            ElseIf ltyaObj.Contains("C=36") Then
                ltqyName = "C=36"
            End If
        End If

        ' tmHou is updated only for a "现浇" platform type.
        Dim tmType = RevitVersionClass.GetElemParameter(girderFrameAttribute, "平台类型").AsValueString
        If tmType.Equals("现浇") Then
            tmHou = Math.Round(RevitVersionClass.GetElemParameter(girderFrameAttribute, "平台板厚").AsDouble * 304.8)
        End If


        ' strudDeep duplicates the run's beam height so that other class methods can use it
        ' without the runClass.
        strudDeep = tiDeep


        Return True
    End Function

    ''' <summary>
    ''' Picks the run's main solid: none gives Nothing, and a single solid is returned directly.
    ''' With several solids, the one with the fewest downward-facing planar faces is chosen, and the
    ''' first one wins a tie; for example, counts [3, 1, 1] select index 1.
    ''' </summary>
    Private Function GetStairRunSolid(ByVal elem As Element) As Autodesk.Revit.DB.Solid
        Dim solidList = RevitGeometryLib.GeometryGraphy.GetSolids(elem)
        If solidList Is Nothing OrElse solidList.Length = 0 Then
            Return Nothing
        ElseIf solidList.Length = 1 Then
            Return solidList(0)
        Else
            Dim planarCountList As Integer() = Nothing
            For i = 0 To solidList.Length - 1
                Dim tSolid = solidList(i)
                Dim piter = tSolid.Faces.ForwardIterator
                Dim tPlanarFaceCount As Integer = 0
                While piter.MoveNext
                    Dim pFace = TryCast(piter.Current, PlanarFace)
                    If pFace Is Nothing Then
                        Continue While
                    End If
                    Dim normal = pFace.ComputeNormal(New UV(0.5, 0.5))
                    ' A face counts as facing down when its normal, taken at UV (0.5, 0.5), has Z
                    ' within 0.0001 of -1.
                    If Math.Abs(normal.Z + 1) < 0.0001 Then
                        tPlanarFaceCount += 1
                    End If

                End While
                If planarCountList Is Nothing Then
                    ReDim planarCountList(0)
                Else
                    ' The array grows by one slot per solid, so its indices line up with
                    ' solidList.
                    ReDim Preserve planarCountList(planarCountList.Length)
                End If
                planarCountList(planarCountList.Length - 1) = tPlanarFaceCount
            Next
            Dim minPlanarFlage As Integer = 0
            Dim minPlanarCount As Integer = planarCountList(0)
            For i = 1 To planarCountList.Length - 1
                ' The comparison is strict, so on equal counts the earliest solid is kept.
                If planarCountList(i) < minPlanarCount Then
                    minPlanarCount = planarCountList(i)
                    minPlanarFlage = i
                End If
            Next
            Return solidList(minPlanarFlage)
        End If

    End Function

    ''' <summary>
    ''' Expects a non-null solid. Collects the outline of each upward-facing planar face, keyed by
    ''' the Z of the face origin, and then passes the dictionary to GetStairRunMidHeightGraphicObjs
    ''' with 0.
    ''' </summary>
    Private Function GetStairRunMidTopObjs(solid As Autodesk.Revit.DB.Solid) As Dictionary(Of Double, GraphicsBlock())
        Dim midTopDic As New Dictionary(Of Double, GraphicsBlock())
        Dim piter = solid.Faces.ForwardIterator
        While piter.MoveNext
            Dim pFace = TryCast(piter.Current, PlanarFace)
            Dim minZ As Double = Double.MinValue
            Dim tdObj As GraphicsBlock() = Nothing
            If pFace Is Nothing Then
                Continue While
            End If
            Dim normal = pFace.ComputeNormal(New UV(0.5, 0.5))
            ' Only faces whose normal Z is within 0.0001 of 1, meaning they point up, are
            ' collected.
            If Math.Abs(normal.Z - 1) < 0.0001 Then
                Dim eaIt = pFace.EdgeLoops.ForwardIterator
                While eaIt.MoveNext
                    Dim obj = eaIt.Current
                    If TypeOf obj Is EdgeArray Then
                        Dim ea = CType(obj, EdgeArray)
                        If ea IsNot Nothing Then
                            For Each e As Edge In ea
                                Dim c As Curve = e.AsCurve
                                ' The edges of all loops of one face accumulate into tdObj, which
                                ' starts again as Nothing for each face because it is declared
                                ' inside the loop.
                                ContructCurveToGraphicsBlock(c, tdObj)
                            Next
                        End If
                    End If
                End While
                minZ = pFace.Origin.Z
                ' Keys are exact Double heights, so a later face at the same origin Z is dropped,
                ' while heights differing only by rounding noise stay separate.
                If Not midTopDic.ContainsKey(minZ) Then
                    midTopDic.Add(minZ, tdObj)
                End If
            End If
        End While
        Return GetStairRunMidHeightGraphicObjs(midTopDic, 0)
    End Function
    ''' <summary>
    ''' Builds a StairLandClass from the landing's solid, its rotated outline from
    ''' StairsGraphicClass.GetEleObj, and the girders and walls along its border.
    ''' </summary>
    Public Sub GetLandAttribute(ByVal stairLandId As Autodesk.Revit.DB.ElementId, ByRef landClass As StairLandClass)
        landClass = New StairLandClass
        Dim stairLand = CType(m_doc.GetElement(stairLandId), StairsLanding)
        Dim bh As Double = stairLand.BaseElevation
        Dim h As Double = 0

        Dim tempSolid As Autodesk.Revit.DB.Solid = GraphicOperation.ConstructSolid(stairLand)

        Dim cad As New CadLib.CadCore
        Dim cur As New StairsGraphicClass(cad, m_doc, m_app)
        Dim maxZ As Double = 0
        Dim cpt As CadLib.PointDouble = New CadLib.PointDouble
        Dim tempBlock As CadLib.GraphicsBlock = Nothing
        '将ele旋转obj值的角度
        Dim rAng As Double = CDbl(angCol(stairLandId.ToString))
        ' GetEleObj receives the landing rotated by the angle read from angCol. Whatever h, maxZ,
        ' cpt and tempBlock hold after this call is what is stored below, so tempBlock must not be
        ' Nothing afterwards.
        Dim topObj = cur.GetEleObj(stairLand, rAng, h, maxZ, cpt, tempBlock)

        ' maxMbrLen is the longer side of the outline's bounding rectangle; for example, a 3000 by
        ' 1200 box gives 3000.
        Dim maxMbrLen As Double = Math.Max(tempBlock.DblMbr.XMax - tempBlock.DblMbr.XMin,
                                           tempBlock.DblMbr.YMax - tempBlock.DblMbr.YMin)
        landClass.stairLand = stairLand
        landClass.BaseElevation = bh
        landClass.Height = Math.Round(h)
        landClass.solid = tempSolid
        ' maxZ is divided by 304.8, the reverse of the foot-to-millimetre scaling used in the rest
        ' of this file.
        landClass.maxZ = maxZ / 304.8
        landClass.topObj = topObj
        landClass.cpt = cpt
        landClass.oriObj = tempBlock
        landClass.maxMbrLen = maxMbrLen
        landClass.rAng = rAng

        '平台是否包含板下梁
        Dim girderdic = GetStairLandBorderGirder(landClass, allGirderList)
        ' Walls are matched with the same method as beams. Both searches run after landClass is
        ' filled, because they receive it.
        Dim walldic = GetStairLandBorderGirder(landClass, allWallList)

        landClass.landGirderDic = girderdic
        landClass.landWallDic = walldic
        ' jmxz is derived from the rotated top outline only.
        landClass.jmxz = SameGraphyClass.GetJMType(topObj)

    End Sub

End Class
