' Works out the gross and net area for the current element; the net area takes off a weighted
' average thickness of the slabs it overlaps. Calc runs in a fixed order: SetPosValue, then
' InitIntersectComponent creates the two per-element collections, then GetAllWQJSJInterElems fills
' them with intersecting elements, and then CalcWQJSJ1 builds one CalcResult per item. For
' net-area items, GetAverBoardPly finds slabs that overlap the element both vertically and in
' plan. It sums overlap area times slab thickness, takes off slab holes, and divides by element
' thickness times length. Results are totalled when IsQDDERule is set.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports CadLib.CadOperateClass
Imports GraphicsMathLib
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Public Class WQJSJClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 701
    ''' <summary>
    ''' Slab elements (class 板) found intersecting the current element. The collection is recreated
    ''' on every Calc and read by the net-area items.
    ''' </summary>
    Private colFloor As Microsoft.VisualBasic.Collection = Nothing
    ''' <summary>
    ''' Intersecting elements classed 墙身, 墙身开洞, 墙基 or 墙基开洞, which GetAverBoardPly adds to its
    ''' overlap list.
    ''' </summary>
    Private colPole As Microsoft.VisualBasic.Collection = Nothing
    Public Shared NeedSubClassNames As String() = {"墙身", "墙身开洞", "墙基", "墙基开洞", "板"}
    ''' <summary>
    ''' 功能：   构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub
    Public Overrides Sub Calc()
        SetPosValue(True)
        ' Must run before GetAllWQJSJInterElems, because both fields start as Nothing. Fresh
        ' collections also keep elements from an earlier Calc on the same instance from being
        ' counted again.
        InitIntersectComponent()
        GetAllWQJSJInterElems(Me.curEle.Document, Me.curEle)
        CalcWQJSJ1()
    End Sub

    Public Overrides Sub InitIntersectComponent()
        Me.colFloor = New Microsoft.VisualBasic.Collection
        Me.colPole = New Microsoft.VisualBasic.Collection
    End Sub
    ''' <summary>
    ''' 功能：   获取与该外墙穿过的最顶楼板扣洞后的加权平均厚度
    ''' 参数：   colCrossFloor-----与该外墙在高度方向上重叠的楼板集合（多的过分）
    '''          JSJ-----构件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetAverBoardPly(ByVal colCrossFloor As Microsoft.VisualBasic.Collection, ByVal JSJ As Element, ByRef col3DCheckId As Microsoft.VisualBasic.Collection) As Double
        ' Returns 0 when no slabs are supplied. This is also the path taken when the user rule
        ' does not list 板, because the caller then passes Nothing.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            GetAverBoardPly = 0
            Exit Function
        End If
        ' Heights are whole millimetres. The element's top and bottom bound the vertical overlap
        ' test for every slab, hole and wall-class element below.
        Dim topHeight As Integer = 0
        Dim bottomHeight As Integer = 0
        GetWallAbsoluteUDHeight(m_doc, JSJ, topHeight, bottomHeight)
        Dim colOverFloor As New Microsoft.VisualBasic.Collection         '''记录与该构件在高度方向上有重叠的楼板
        Dim colOverFloorHole As New Microsoft.VisualBasic.Collection       '''记录与该构件在高度方向上有重叠的楼板的开洞
        Dim JSJGraphy As CadLib.GraphicsBlock = GetWallGraphy(JSJ)
        If JSJGraphy Is Nothing Then
            GetAverBoardPly = 0
            Exit Function
        End If
        ''''获取所有与构件在高度上有重叠的楼板（各标高段）及其相关信息
        Dim overFloor As Autodesk.Revit.DB.Element
        For Each overFloor In colCrossFloor
            Dim thk As Double = BoardClass.GetBoardXS(overFloor.Document, m_app, overFloor, False)
            Dim boardTopHeight As Integer = 0
            Dim boardBottomHeight As Integer = 0
            ''''利用顶层标高
            If System.Math.Abs(thk - 1) < 0.0001 Then
                GetBoardAbsoluteUDHeight(m_doc, overFloor, boardTopHeight, boardBottomHeight)
            Else
                Dim bound As BoundingBoxXYZ = overFloor.BoundingBox(m_doc.GetElement(overFloor.OwnerViewId))    '''unit:feet
                Dim maxZ As Double = bound.Max.Z * 304.8
                Dim minZ As Double = bound.Min.Z * 304.8
                boardTopHeight = maxZ
                boardBottomHeight = minZ
            End If
            '''可以根据高度方向是否有重叠筛选一波
            Dim crossLevelHeight As Integer = 0
            ' A slab counts only if it overlaps the element's height range and its bottom outline
            ' overlaps the element outline in plan. The overlap height returned by IsCross is not
            ' used.
            If IsCross(topHeight, bottomHeight, boardTopHeight, boardBottomHeight, crossLevelHeight) = True Then
                Dim boardObj As CadLib.GraphicsBlock = GetBoardBottomAreaObj(overFloor)
                If Not boardObj Is Nothing AndAlso OverlayClass.IsOverGraphy1(JSJGraphy, boardObj) = True Then
                    Dim overBoardKey As New CptLib.OverObjClass
                    overBoardKey.obj = boardObj
                    overBoardKey.id = overFloor.Id.IntegerValue
                    overBoardKey.upHeight = boardTopHeight
                    overBoardKey.downHeight = boardBottomHeight
                    colOverFloor.Add(overBoardKey)
                    ''''获取开洞
                    Dim colhole As Microsoft.VisualBasic.Collection = GetHoleObj(m_doc, m_app, overFloor)
                    If Not colhole Is Nothing AndAlso colhole.Count > 0 Then
                        Dim overHoleobj As CadLib.GraphicsBlock    '''扣除开洞处的面积
                        For Each overHoleobj In colhole
                            If OverlayClass.IsOverGraphy1(JSJGraphy, overHoleobj) Then
                                Dim overHokeKey As New CptLib.OverObjClass
                                overHokeKey.obj = overHoleobj
                                overHokeKey.id = overFloor.Id.IntegerValue
                                overHokeKey.upHeight = boardTopHeight
                                overHokeKey.downHeight = boardBottomHeight
                                colOverFloorHole.Add(overHokeKey)
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' Without an overlapping slab the result is 0, even if wall-class elements overlap, since
        ' those are only gathered below.
        If colOverFloor.Count = 0 Then
            GetAverBoardPly = 0
            Exit Function
        End If
        ''''判断获取的楼板区域与外墙相交区域是否有非标准的构件比如预留孔
        Dim FILjsjarea As Double = 0
        ' Wall-class elements that overlap in both height and plan join the slab list before
        ' GetOverObj, each with its own heights. The class filter in the summing loop keeps them
        ' out of the thickness sum itself.
        If Not colPole Is Nothing AndAlso colPole.Count > 0 Then
            Dim poleElem As Element
            For Each poleElem In colPole
                Dim topHeight1 As Integer = 0
                Dim bottomHeight1 As Integer = 0
                GetPoleAbsoluteUDHeight(m_doc, poleElem, topHeight1, bottomHeight1)
                Dim poleLevelHeight As Integer = 0
                If IsCross(topHeight, bottomHeight, topHeight1, bottomHeight1, poleLevelHeight) = True Then
                    Dim TxGraphy As CadLib.GraphicsBlock = Nothing
                    If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, TxGraphy) = True Then
                        If Not TxGraphy Is Nothing AndAlso OverlayClass.IsOverGraphy1(JSJGraphy, TxGraphy) Then
                            Dim overBoardKey As New CptLib.OverObjClass
                            overBoardKey.obj = TxGraphy
                            overBoardKey.id = poleElem.Id.IntegerValue
                            overBoardKey.upHeight = topHeight1
                            overBoardKey.downHeight = bottomHeight1
                            colOverFloor.Add(overBoardKey)
                        End If
                    End If
                End If
            Next
        End If

        ' wbkey describes the current element for GetOverObj, whose output colResultBack is read
        ' below as OverObjClass entries with ids, heights and outlines.
        Dim colResultBack As Microsoft.VisualBasic.Collection = Nothing
        Dim wbkey As New CptLib.OverObjClass
        wbkey.obj = JSJGraphy
        wbkey.id = Me.curEle.Id.IntegerValue
        wbkey.upHeight = topHeight
        wbkey.downHeight = bottomHeight
        GetOverObj(wbkey, colOverFloor, colResultBack)
        If colResultBack Is Nothing OrElse colResultBack.Count = 0 Then
            GetAverBoardPly = 0
        Else
            Dim JSJarea As Double = 0
            If Not colResultBack Is Nothing AndAlso colResultBack.Count > 0 Then
                Dim index As Integer
                Dim key As CptLib.OverObjClass
                ' Each returned entry adds its outline area times the thickness of its element;
                ' for example, 1,000,000 mm² from a 120 mm slab adds 120,000,000. Entries with id
                ' 0, an empty class name or one of the listed class names add nothing.
                For index = 1 To colResultBack.Count Step 1
                    key = colResultBack.Item(index)
                    If IsDBNull(key.id) = False AndAlso key.id <> 0 Then
                        Dim className As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(key.id)), m_doc)
                        If className <> "墙身" AndAlso className <> "墙身开洞" AndAlso className <> "墙基" AndAlso className <> "墙基开洞" AndAlso className <> "" AndAlso className <> "规则过梁" AndAlso className <> "非规则过梁" AndAlso className <> "板缝" AndAlso className <> "剪力墙" AndAlso className <> "混凝土梁" AndAlso className <> "组合墙" Then
                            Dim levelHeight As Integer = 0
                            If IsCross(topHeight, bottomHeight, key.upHeight, key.downHeight, levelHeight) Then
                                Dim lvId As Integer = key.id
                                Dim curBoardPly As Double = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(lvId)))
                                JSJarea = JSJarea + (key.obj.CalcArea()) * curBoardPly
                                ' Each contributing id is recorded once, keyed by its text. The
                                ' Contains check avoids a duplicate-key error when several entries
                                ' share one element, and the ByRef collection goes on to the
                                ' caller's deduction check.
                                If col3DCheckId.Contains(key.id.ToString) = False Then
                                    col3DCheckId.Add(key.id, key.id.ToString, , )
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Hole entries are matched through GetOverObjs and subtract area times the owning
            ' slab's thickness, so several holes in one slab each reduce the sum. Hole ids are not
            ' added to col3DCheckId.
            If Not colOverFloorHole Is Nothing AndAlso colOverFloorHole.Count > 0 Then
                '''处理楼板扣除的洞（可能有多个洞）
                Dim colOverFloorHoleBack As Microsoft.VisualBasic.Collection = Nothing
                GetOverObjs(wbkey, colOverFloorHole, colOverFloorHoleBack)
                If Not colOverFloorHoleBack Is Nothing AndAlso colOverFloorHoleBack.Count > 0 Then
                    Dim index As Integer
                    Dim key As CptLib.OverObjClass
                    For index = 1 To colOverFloorHoleBack.Count Step 1
                        key = colOverFloorHoleBack.Item(index)
                        Dim levelHeight As Integer = 0
                        If IsCross(topHeight, bottomHeight, key.upHeight, key.downHeight, levelHeight) Then
                            Dim lvId As Integer = key.id
                            If lvId = 0 Then
                                Continue For
                            End If
                            Dim curBoardPly As Double = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(lvId)))
                            JSJarea = JSJarea - (key.obj.CalcArea()) * curBoardPly
                        End If
                    Next
                End If
            End If

            ' The divisor is element thickness times the length of its line graphic. Continuing
            ' the example, a 200 mm thick, 5000 mm long element gives 1,000,000, so the average is
            ' 120,000,000 / 1,000,000 = 120 mm. A divisor of zero or less returns 0 instead.
            Dim JSJGraphyLine As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, JSJ)
            Dim area As Double = GetWallPlyByType(m_doc, JSJ) * JSJGraphyLine.CalcLen() - FILjsjarea
            If area > 0 Then
                GetAverBoardPly = JSJarea / area
            Else
                GetAverBoardPly = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Converts each group from BoardClass.GetBoardEdgeColl into a GraphicsBlock and drops groups
    ''' that do not convert. With no groups the result is an empty collection, never Nothing.
    ''' </summary>
    Public Function GetHoleObj(ByVal doc As Document,
                           ByVal app As Application,
                           ByVal elem As Element) As Microsoft.VisualBasic.Collection
        Dim colGraph As Microsoft.VisualBasic.Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim colGraph1 As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        If Not colGraph Is Nothing Then
            Dim colGraph3 As Object
            For Each colGraph3 In colGraph
                Dim gp As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(colGraph3, gp)
                If Not gp Is Nothing Then
                    colGraph1.Add(gp)
                End If
            Next
        End If
        Return colGraph1
    End Function

    Private Sub CalcWQJSJ1()
        Dim volume As Double = 0
        Dim wallArea As Double = 0
        ' IsRectangularWall also fills volume, which becomes the gross-area result for
        ' non-rectangular elements.
        Dim isRectangleWall As Boolean = IsRectangularWall(m_doc, curEle, volume, wallArea)
        ' Length and height are whole millimetres, and results divide each by 1000; for example,
        ' 5000 and 3000 give a gross area of 5 * 3 = 15.
        Dim wallLength As Integer = CurGraphy.CalcLen()
        Dim height As Integer = GetWQJSJHeight(Me.curEle)
        ' aver is declared outside the loop, so a net-area item whose rule list is empty reuses
        ' the value from an earlier net-area item, or 0 if none ran.
        Dim aver As Double = 0
        Dim colAdd As New Microsoft.VisualBasic.Collection
        Dim colMinus As New Microsoft.VisualBasic.Collection
        Dim setCptName As Microsoft.VisualBasic.Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colResultDORLETOR As New Microsoft.VisualBasic.Collection
        Dim curType As String = MemoryProperDataClass.CurType
        Dim floorName As String = String.Empty
        Dim characteristics As String = ""
        AddCharacteristic(Me.curEle, characteristics)
        AddCharacteristic(CANames.CName_WallTopLevelOffset, CTDbl(height / 1000), characteristics)
        AddAnnotation(Me.curEle, characteristics)
        For Each calcCptName As String In setCptName
            Dim result As New CptLib.CalcResult With {.characteristic = characteristics, .remark = GetRemark(Me.curEle, curValue.cptClass, calcCptName)}
            Dim col3DCheckId As New Microsoft.VisualBasic.Collection '记录所有扣减的id
            Select Case calcCptName
                Case CNames.CptCalc_AreaName
                    If IsUserDefineRule = True Then
                        If isRectangleWall Then
                            result.formula = "" & CTDbl(wallLength / 1000) & "(长)" & "*" & CTDbl(height / 1000)
                            result.result = wallLength / 1000 * height / 1000
                        Else
                            result.formula = "" & CTDbl(volume)
                            result.result = volume
                        End If
                    End If
                    GetDedectionsCheckContent(Me.curEle, col3DCheckId, MemoryProperDataClass.CurType, calcCptName, result)
                    colResultDORLETOR.Add(result, calcCptName)
                Case CNames.CptCalc_AreaNetName
                    If IsUserDefineRule = True Then
                        Dim moneyName As ArrayList = GetUserDefineRule(curType, calcCptName)
                        If moneyName IsNot Nothing AndAlso moneyName.Count > 0 Then
                            Dim col As Microsoft.VisualBasic.Collection = Nothing
                            ' ArrayList.Contains matches whole entries, so only an entry exactly
                            ' equal to 板 passes the slabs. Otherwise Nothing is passed and the
                            ' average is 0.
                            If moneyName.Contains("板") Then
                                col = colFloor
                            End If
                            aver = GetAverBoardPly(col, Me.curEle, col3DCheckId)
                        End If
                        ' Net area is length times (height less the average slab thickness). With
                        ' 5000, 3000 and an average of 120, the result is 5 * 2880 / 1000 = 14.4.
                        result.formula = "" & CTDbl(wallLength / 1000) & "(长)" & "*(" & CTDbl(height / 1000) & "-" & CTDbl(aver / 1000) & ")(净面积)"
                        result.result = wallLength / 1000 * (height - aver) / 1000
                    End If
                    GetDedectionsCheckContent(Me.curEle, col3DCheckId, MemoryProperDataClass.CurType, calcCptName, result)
                    colResultDORLETOR.Add(result, calcCptName)

                ' Computed exactly as the item above, but with its own rule list.
                Case CNames.CptCalc_AreaNetName_15
                    If IsUserDefineRule = True Then
                        Dim moneyName As ArrayList = GetUserDefineRule(curType, calcCptName)
                        If moneyName IsNot Nothing AndAlso moneyName.Count > 0 Then
                            Dim col As Microsoft.VisualBasic.Collection = Nothing
                            If moneyName.Contains("板") Then
                                col = colFloor
                            End If
                            aver = GetAverBoardPly(col, Me.curEle, col3DCheckId)
                        End If
                        result.formula = "" & CTDbl(wallLength / 1000) & "(长)" & "*(" & CTDbl(height / 1000) & "-" & CTDbl(aver / 1000) & ")(净面积)"
                        result.result = wallLength / 1000 * (height - aver) / 1000
                    End If
                    GetDedectionsCheckContent(Me.curEle, col3DCheckId, MemoryProperDataClass.CurType, calcCptName, result)
                    colResultDORLETOR.Add(result, calcCptName)
                ' Items not handled here are never added to colResultDORLETOR, so they get no bill
                ' total.
                Case Else
                    result.formula = ""
                    result.result = 0
            End Select
        Next
        ' 求清单总量
        If IsQDDERule Then
            ' Totals run in this order over the same collection: ZDYDE, then ZDYQD, then
            ' GetQDResult, then GetEnterpriseResult.
            GetItemResult(colResultDORLETOR, BaseGraphy.Mode.ZDYDE)
            GetItemResult(colResultDORLETOR, BaseGraphy.Mode.ZDYQD)
            GetQDResult(colResultDORLETOR, colResultDORLETOR)
            GetEnterpriseResult(colResultDORLETOR)
        End If
    End Sub
    ''' <summary>
    ''' 功能：    获取外墙挂件的高度
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetWQJSJHeight(ByVal wqjsjElem As Element) As Integer
        ' Walls take GetWallHeight. Any other element uses the first parameter named
        ' CName_WallTopLevelOffset, converted from feet to millimetres. If no such parameter
        ' exists, the function ends without Return and so gives 0.
        If TypeOf wqjsjElem Is Wall Then '墙
            Return GetWallHeight(m_doc, wqjsjElem)
        Else '非标构件

            Dim para As Parameter
            For Each para In wqjsjElem.Parameters

                If para.Definition.Name = CANames.CName_WallTopLevelOffset Then
                    Return para.AsDouble * 304.8
                End If
            Next

        End If
    End Function

    ''' <summary>
    ''' 获取与该挂件相交的构件并按类别归集
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="jsj"></param>
    ''' <remarks></remarks>
    Private Sub GetAllWQJSJInterElems(doc As Document, jsj As Element)
        ' Every intersecting element other than the current one is sorted by class name: the four
        ' wall classes go to colPole, 板 goes to colFloor, and all others are dropped.
        ' InitIntersectComponent must have run first, or the Add calls meet Nothing.
        Dim allInterElem = Intersect.GetAllIntersectElemInBox(doc, jsj, False, False, False)
        If allInterElem IsNot Nothing Then
            For Each elem In allInterElem
                If elem.Id.IntegerValue <> jsj.Id.IntegerValue Then
                    Dim curType = MemoryProperDataClass.GetComponentClassName(elem, elem.Document)
                    Select Case curType
                        Case "墙身", "墙身开洞", "墙基", "墙基开洞"
                            colPole.Add(elem)
                        Case "板"
                            colFloor.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub
End Class
