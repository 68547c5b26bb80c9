Imports CadLib
Imports Graphics2DLib
Imports GraphicsMathLib

''' <summary>
''' 轴网表类
''' </summary>
Partial Public Class AxesTableClass

    ''' <summary>
    ''' Angle loaded for each axis id by GetAxesInfoByID. A value of 0 sends InitAexs down the X/Y
    ''' collection path, and GetUDNum keeps the lines at txtAngle + txtEddy.
    ''' </summary>
    Dim txtAngle As Single = 0
    ''' <summary>
    ''' Second angle loaded for each axis id. GetLRNum keeps the lines at this angle alone, and
    ''' GetUDNum adds it to txtAngle. InitAxesInfo resets both to 0 before each lookup.
    ''' </summary>
    Dim txtEddy As Single = 0

    'CAD文件读写修改对象
    Dim cadObj As CadLib.CadCore = Nothing

    ''' <summary>
    ''' Layer value from cadObj.GetRealFno(PaperId, 1). InitAexs and InitAxesObj set it, and
    ''' GetUDNum, GetLRNum and GetAL pass it to GetObjValue; it stays 0 or stale until one of those
    ''' loaders has run.
    ''' </summary>
    Dim fno As Integer = 0
    ''' <summary>
    ''' Grid kind written into each AxesArea entry. The collection-based paths set 3, and the
    ''' database paths load it for each id; there a value of 1 selects the UD/LR split by angle and
    ''' any other value selects GetAL.
    ''' </summary>
    Dim AxesType As Integer = 0

    ''' <summary>
    ''' 初始化Revit轴线
    ''' </summary>
    ''' <param name="doc">revit的Document</param>
    Public Sub InitAxes(ByVal doc As Autodesk.Revit.DB.Document, ByRef AxesArea As AxesArea())
        ' Collects the document's Grid elements in the grids category. GetGraphyByElemId turns
        ' each one into a CAD graphic, which is classified into the X or Y group by its angle; the
        ' groups are then bounded, sorted, saved to the axis table and appended as one AxesArea
        ' entry.
        Dim fileterEle As New Autodesk.Revit.DB.FilteredElementCollector(doc)
        Dim gridList As List(Of Autodesk.Revit.DB.Element) = fileterEle.OfClass(GetType(Autodesk.Revit.DB.Grid)).OfCategory(Autodesk.Revit.DB.BuiltInCategory.OST_Grids).ToElements
        ' Revit grids are treated as a straight orthogonal grid, so the entry is tagged 3 and its
        ' Angle and Length stay empty.
        AxesType = 3
        Dim theGraphy As CadLib.GraphicsBlock = Nothing

        Dim colAxes As New Collection
        Dim colLine As Collection = Nothing
        Dim axesline As New AxesLineType
        Dim ptN1 As New CadLib.PointDouble
        Dim ptN2 As New CadLib.PointDouble
        Dim lineAng As Integer = 0
        For Each grid As Autodesk.Revit.DB.Element In gridList
            theGraphy = GetGraphyByElemId(doc, grid.Id)
            ' Grids with no graphic or no name are skipped, so every stored line carries a label.
            If theGraphy Is Nothing Then
                Continue For
            End If

            If grid.Name = "" Then
                Continue For
            End If

            ' Only polyline graphics are grouped; other shapes are ignored.
            If TypeOf theGraphy Is CadLib.PolyLineBlock Then
                theGraphy.GetBegEndPoint(ptN1, ptN2)
                ' The angle is folded into 0 to 180 so that both drawing directions of a line
                ' classify alike: for example, 270 becomes 90 and 200 becomes 20.
                lineAng = GraphicsMathLib.ComponentMath.GetLineAngle(ptN1, ptN2)
                If lineAng > 180 Then
                    lineAng = lineAng - 180
                End If
                ' Lines within 45 degrees of horizontal go to the X group and the rest go to Y. So
                ' 30 and 150 give X, 100 gives Y, and the boundaries 45 and 135 both count as X.
                If lineAng <= 45 Or lineAng >= 135 Then
                    ' Each group collection is created on its first line, stored under its key,
                    ' and reused for the lines that follow.
                    If colAxes.Contains("X") Then
                        colLine = colAxes.Item("X")
                    Else
                        colLine = New Collection
                        colAxes.Add(colLine, "X")
                    End If
                Else
                    If colAxes.Contains("Y") Then
                        colLine = colAxes.Item("Y")
                    Else
                        colLine = New Collection
                        colAxes.Add(colLine, "Y")
                    End If
                End If
                axesline.AxesNum = grid.Name
                axesline.pt1 = ptN1
                axesline.pt2 = ptN2
                colLine.Add(axesline)
            Else

            End If
        Next

        ' With no polylines nothing is appended, and AxesArea is left as it was passed.
        If colAxes.Count = 0 Then
            Exit Sub
        End If

        Dim theGraphyPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim theMbr As New CadLib.MBRDoubleVar
        ' GetDblMbrPath fills theMbr with the bounding box of all lines and returns that box as a
        ' rectangle path. The box must be filled before OrderAxesLineNum runs, because that method
        ' sorts each group against the box's centre lines.
        theGraphyPath = GetDblMbrPath(colAxes, theMbr)
        OrderAxesLineNum(colAxes, theMbr)

        ' An entry needs both groups. With only one group the grid is dropped here, and the axis
        ' table is not rewritten.
        If colAxes.Contains("X") = False Or colAxes.Contains("Y") = False Then
            Exit Sub
        End If

        ' Replaces the axis table contents with the sorted groups, so this call depends on the
        ' sorting done above.
        Call SaveAxisData(colAxes)

        ' Appends one slot: a Nothing array becomes length 1, and otherwise the array grows by one
        ' and keeps its existing entries.
        If AxesArea Is Nothing Then
            ReDim AxesArea(0)
        Else
            ReDim Preserve AxesArea(AxesArea.Length)
        End If
        Dim UDArray() As AxesLineType = Nothing
        Dim LRArray() As AxesLineType = Nothing
        ' The near-horizontal X lines become UD and the near-vertical Y lines become LR, each in
        ' sorted order.
        Call GetLRUDNum(colAxes("X"), UDArray)
        Call GetLRUDNum(colAxes("Y"), LRArray)
        AxesArea(AxesArea.Length - 1).Angle = Nothing  '该张图所有的轴线夹角
        AxesArea(AxesArea.Length - 1).AxesType = AxesType
        AxesArea(AxesArea.Length - 1).Length = Nothing
        AxesArea(AxesArea.Length - 1).LR = LRArray
        AxesArea(AxesArea.Length - 1).UD = UDArray
        AxesArea(AxesArea.Length - 1).path = theGraphyPath
    End Sub

    ''' <summary>
    ''' Uses the same grouping as the Revit overload, but the graphics come from dicObj's values and
    ''' the labels from its keys. When b is True, lines whose folded angle is more than 5 above a
    ''' multiple of 90 are skipped before grouping.
    ''' </summary>
    Public Sub InitAxes(ByVal doc As Autodesk.Revit.DB.Document, ByVal dicObj As Dictionary(Of String, CadLib.GraphicsBlock), ByRef AxesArea As AxesArea(), ByVal b As Boolean)
        AxesType = 3
        Dim theGraphy As CadLib.GraphicsBlock = Nothing

        Dim colAxes As Collection = New Collection
        Dim colLine As Collection = Nothing
        Dim axesline As New AxesLineType
        Dim ptN1 As New CadLib.PointDouble
        Dim ptN2 As New CadLib.PointDouble
        Dim lineAng As Integer = 0
        ' Entries with a Nothing value are skipped, and values that are not polylines fall through
        ' without effect.
        For Each ap As KeyValuePair(Of String, CadLib.GraphicsBlock) In dicObj
            theGraphy = ap.Value
            If theGraphy Is Nothing Then
                Continue For
            End If

            If TypeOf theGraphy Is CadLib.PolyLineBlock Then
                theGraphy.GetBegEndPoint(ptN1, ptN2)
                lineAng = ComponentMath.GetLineAngle(ptN1, ptN2)
                If lineAng > 180 Then
                    lineAng = lineAng - 180
                End If
                If b = True Then
                    ' Keeps only angles whose remainder modulo 90 is 5 or less: 3, 90 and 94 pass,
                    ' while 60, 88 and 178 are skipped.
                    If lineAng Mod 90 > 5 Then
                        Continue For
                    Else

                    End If
                End If

                'X轴
                If lineAng <= 45 Or lineAng >= 135 Then
                    If colAxes.Contains("X") Then
                        colLine = colAxes.Item("X")
                    Else
                        colLine = New Collection
                        colAxes.Add(colLine, "X")
                    End If
                Else
                    If colAxes.Contains("Y") Then
                        colLine = colAxes.Item("Y")
                    Else
                        colLine = New Collection
                        colAxes.Add(colLine, "Y")
                    End If
                End If
                ' The dictionary key becomes the axis label, so there is no check for an empty
                ' name here.
                axesline.AxesNum = ap.Key
                axesline.pt1 = ptN1
                axesline.pt2 = ptN2
                colLine.Add(axesline)

            Else


            End If
        Next

        ' Unlike the Revit overload, one group is enough to append an entry. In that case sorting
        ' and SaveAxisData return early, although SaveAxisData still clears the table first.
        If colAxes.Count = 0 Then
            Exit Sub
        End If

        Dim theGraphyPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim theMbr As New CadLib.MBRDoubleVar
        theGraphyPath = GetDblMbrPath(colAxes, theMbr)
        OrderAxesLineNum(colAxes, theMbr)
        Call SaveAxisData(colAxes)
        If AxesArea Is Nothing Then
            ReDim AxesArea(0)
        Else
            ReDim Preserve AxesArea(AxesArea.Length)
        End If
        Dim xArray() As AxesLineType = Nothing
        Dim yArray() As AxesLineType = Nothing
        ' Each array is filled only if its group exists, so UD or LR can be Nothing in the
        ' appended entry.
        If colAxes.Contains("X") = True Then
            Call GetLRUDNum(colAxes("X"), xArray)
        End If
        If colAxes.Contains("Y") = True Then
            Call GetLRUDNum(colAxes("Y"), yArray)
        End If

        AxesArea(AxesArea.Length - 1).Angle = Nothing  '该张图所有的轴线夹角
        AxesArea(AxesArea.Length - 1).AxesType = AxesType
        AxesArea(AxesArea.Length - 1).Length = Nothing
        ' Same mapping as the Revit overload: the Y group goes to LR and the X group goes to UD.
        AxesArea(AxesArea.Length - 1).LR = yArray
        AxesArea(AxesArea.Length - 1).UD = xArray
        AxesArea(AxesArea.Length - 1).path = theGraphyPath
    End Sub

    ''' <summary>
    ''' 将轴线信息保存到临时数据库中
    ''' </summary>
    Private Sub SaveAxisData(ByVal colAxesInfo As Collection)
        ' The table is cleared before any check, so empty or one-sided input leaves it empty.
        Call SqlDbOperating.DBOperationClass.DeleteaxisInfo()

        If colAxesInfo Is Nothing OrElse colAxesInfo.Count = 0 Then
            Exit Sub
        End If

        Dim colAxisX As Collection = Nothing
        Dim colAxisY As Collection = Nothing
        If colAxesInfo.Contains("X") = True Then colAxisX = colAxesInfo("X")
        If colAxesInfo.Contains("Y") = True Then colAxisY = colAxesInfo("Y")
        ' Both groups must exist, so rows are written only for complete grids.
        If colAxisX Is Nothing OrElse colAxisY Is Nothing Then Exit Sub

        ' The first line of each sorted group is the reference and is stored with distance 0.
        ' Every later line is stored with the distance from its pt1 to that reference line,
        ' converted to Integer.
        Dim axisXBeginLine As AxesLineType = colAxisX.Item(1)
        Dim axisYBeginLine As AxesLineType = colAxisY.Item(1)

        For ig As Integer = 1 To colAxisX.Count
            Dim axisXLine As AxesLineType = colAxisX.Item(ig)
            Dim axesXName As String = axisXLine.AxesNum
            Dim axesXdist As Integer = 0
            If ig <> 1 Then
                axesXdist = ComponentMath.GetPtToLine(axisXBeginLine.pt1, axisXBeginLine.pt2, axisXLine.pt1)
            End If

            ' The last argument tags the group: 0 for X rows and 1 for Y rows. For example, X
            ' lines lying 0, 6000 and 12000 from the first line produce three rows with distances
            ' 0, 6000 and 12000, each tagged 0.
            Call SqlDbOperating.DBOperationClass.AddaxisInfo(axesXName, axesXdist, 0)
        Next

        For ig As Integer = 1 To colAxisY.Count
            Dim axisYLine As AxesLineType = colAxisY.Item(ig)
            Dim axesYName As String = axisYLine.AxesNum
            Dim axesYdist As Integer = 0
            If ig <> 1 Then
                axesYdist = ComponentMath.GetPtToLine(axisYBeginLine.pt1, axisYBeginLine.pt2, axisYLine.pt1)
            End If

            Call SqlDbOperating.DBOperationClass.AddaxisInfo(axesYName, axesYdist, 1)
        Next

    End Sub

    ''' <summary>
    ''' 初始化轴网数据
    ''' </summary>
    ''' <param name="PaperId">图框号</param>
    Public Sub InitAexs(ByVal theCadobj As CadLib.CadCore, ByVal PaperId As Integer, ByRef AxesArea() As AxesArea)
        ' Stores the CAD object and resolves the layer value into the shared fields that GetUDNum,
        ' GetLRNum and GetAL read. It then builds one AxesArea entry for each table id of this
        ' paper that has objects on its layer.
        cadObj = theCadobj
        fno = cadObj.GetRealFno(PaperId, 1)

        ' The output starts empty, so the result holds only the entries built in this call; with
        ' no table ids it stays Nothing.
        AxesArea = Nothing
        Dim AxesIdArray() As Integer = Nothing
        SqlDbOperating.DBOperationClass.GetTableID(AxesIdArray, PaperId)
        If AxesIdArray Is Nothing Then
            Exit Sub
        End If

        For i As Integer = 0 To AxesIdArray.Length - 1
            ' Ids whose layer has no matching objects are skipped and add no entry.
            If IsExistAxes(cadObj, PaperId, AxesIdArray(i)) Then
                ' Resets the angles before the lookup so that values from the previous id cannot
                ' carry over if the record does not set them.
                Call InitAxesInfo()
                Call SqlDbOperating.DBOperationClass.GetAxesInfoByID(AxesIdArray(i), txtAngle, txtEddy, AxesType)
                Dim fids() As Integer = Nothing
                ' Fetches the id's objects on layer fno by matching field 2 against the negated
                ' id. IsExistAxes uses the same match on its own computed layer.
                cadObj.GetFidsByField(fno, fids, 2, 0 - AxesIdArray(i))

                If fids Is Nothing Then
                    Continue For
                End If

                ' A zero angle is handled as an orthogonal grid rebuilt from object captions with
                ' the X/Y grouping, and the stored type is overridden with 3. Any other angle
                ' keeps the stored type and uses the array helpers.
                If txtAngle = 0 Then
                    AxesType = 3
                    Dim theGraphy As CadLib.GraphicsBlock = Nothing

                    Dim colAxes As New Collection
                    Dim colLine As Collection = Nothing
                    Dim axesline As New AxesLineType
                    Dim ptN1 As New CadLib.PointDouble
                    Dim ptN2 As New CadLib.PointDouble
                    Dim lineAng As Integer = 0
                    Dim graphyRec As New CadLib.GraphyRec

                    For Each fid As Integer In fids
                        theGraphy = cadObj.GetObjValue(fno, fid, graphyRec)
                        If theGraphy Is Nothing Then
                            Continue For
                        End If

                        ' Objects without a caption are skipped, just as unnamed grids are in
                        ' InitAxes.
                        If graphyRec.caption = "" Then
                            Continue For
                        End If

                        If TypeOf theGraphy Is CadLib.PolyLineBlock Then
                            theGraphy.GetBegEndPoint(ptN1, ptN2)
                            lineAng = GraphicsMathLib.ComponentMath.GetLineAngle(ptN1, ptN2)
                            If lineAng > 180 Then
                                lineAng = lineAng - 180
                            End If
                            If lineAng <= 45 Or lineAng >= 135 Then
                                If colAxes.Contains("X") Then
                                    colLine = colAxes.Item("X")
                                Else
                                    colLine = New Collection
                                    colAxes.Add(colLine, "X")
                                End If
                            Else
                                If colAxes.Contains("Y") Then
                                    colLine = colAxes.Item("Y")
                                Else
                                    colLine = New Collection
                                    colAxes.Add(colLine, "Y")
                                End If
                            End If
                            axesline.AxesNum = graphyRec.caption
                            axesline.pt1 = ptN1
                            axesline.pt2 = ptN2
                            colLine.Add(axesline)
                        Else

                        End If
                    Next

                    ' Continue For moves on to the next table id, so an id with no captioned
                    ' polyline adds nothing.
                    If colAxes.Count = 0 Then
                        Continue For
                    End If

                    Dim theGraphyPath As New System.Drawing.Drawing2D.GraphicsPath
                    Dim theMbr As New CadLib.MBRDoubleVar
                    theGraphyPath = GetDblMbrPath(colAxes, theMbr)
                    ' Sorting happens before the both-groups check. This path makes no
                    ' SaveAxisData call, so the axis table is left as it was.
                    OrderAxesLineNum(colAxes, theMbr)

                    If colAxes.Contains("X") = False Or colAxes.Contains("Y") = False Then
                        Continue For
                    End If


                    If AxesArea Is Nothing Then
                        ReDim AxesArea(0)
                    Else
                        ReDim Preserve AxesArea(AxesArea.Length)
                    End If
                    ' X lines go to UD and Y lines go to LR, matching InitAxes.
                    Dim UDArray() As AxesLineType = Nothing
                    Dim LRArray() As AxesLineType = Nothing
                    Call GetLRUDNum(colAxes("X"), UDArray)
                    Call GetLRUDNum(colAxes("Y"), LRArray)
                    AxesArea(AxesArea.Length - 1).Angle = Nothing  '该张图所有的轴线夹角
                    AxesArea(AxesArea.Length - 1).AxesType = AxesType
                    AxesArea(AxesArea.Length - 1).Length = Nothing
                    AxesArea(AxesArea.Length - 1).LR = LRArray
                    AxesArea(AxesArea.Length - 1).UD = UDArray
                    AxesArea(AxesArea.Length - 1).path = theGraphyPath
                Else
                    Dim UD() As AxesLineType = Nothing
                    Dim LR() As AxesLineType = Nothing
                    Dim AngleCase() As AxesLineType = Nothing
                    Dim LengthCase() As AxesArcType = Nothing

                    ' Type 1 means straight axes split by angle into UD (at txtAngle + txtEddy)
                    ' and LR (at txtEddy). Any other type collects the lines into AngleCase and
                    ' the arcs into LengthCase.
                    If AxesType = 1 Then
                        Call GetUDNum(fids, UD)
                        Call GetLRNum(fids, LR)
                    Else

                        Call GetAL(fids, AngleCase, LengthCase)
                    End If

                    Dim path As New System.Drawing.Drawing2D.GraphicsPath
                    ' The outline path is chosen by the type stored in the database for this id,
                    ' not by the AxesType field.
                    GetAxesPathById(AxesIdArray(i), UD, LR, AngleCase, LengthCase, path)

                    ' Each database grid adds one entry. Its Angle and Length hold the line and
                    ' arc arrays from GetAL, or Nothing for type 1.
                    If AxesArea Is Nothing Then
                        ReDim AxesArea(0)
                    Else
                        ReDim Preserve AxesArea(AxesArea.Length)
                    End If
                    AxesArea(AxesArea.Length - 1).Angle = AngleCase  '该张图所有的轴线夹角
                    AxesArea(AxesArea.Length - 1).AxesType = AxesType
                    AxesArea(AxesArea.Length - 1).Length = LengthCase
                    AxesArea(AxesArea.Length - 1).LR = LR
                    AxesArea(AxesArea.Length - 1).UD = UD
                    AxesArea(AxesArea.Length - 1).path = path
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' 初始化轴线信息
    ''' </summary>
    Private Sub InitAxesInfo()
        txtAngle = 0
        txtEddy = 0
    End Sub
    ''' <summary>
    ''' Builds the outline for a database grid. Type 1 becomes the polygon of the first and last UD
    ''' lines, type 2 becomes the shape from GetArcPath, and any other type leaves Path empty. The
    ''' type is read from the database once or twice per call.
    ''' </summary>
    Private Sub GetAxesPathById(ByVal id As Integer, ByVal UD() As AxesLineType, ByVal LR() As AxesLineType, ByVal AngleCase() As AxesLineType, ByVal LengthCase() As AxesArcType, ByRef Path As System.Drawing.Drawing2D.GraphicsPath)
        If SqlDbOperating.DBOperationClass.GetAxesType(id) = 1 Then
            GetLinePath(UD, LR, Path)
        ElseIf SqlDbOperating.DBOperationClass.GetAxesType(id) = 2 Then
            GetArcPath(AngleCase, LengthCase, Path)
        Else

        End If
    End Sub
    ''' <summary>
    ''' Closes a four-corner polygon from the two outer UD lines, taking both ends of the first line
    ''' and both ends of the last line. With UD Nothing the path is left empty.
    ''' </summary>
    Private Sub GetLinePath(ByVal UD() As AxesLineType, ByVal LR() As AxesLineType, ByRef path As System.Drawing.Drawing2D.GraphicsPath)
        If UD Is Nothing Then Exit Sub
        Dim ps(4) As CadLib.PointDouble
        ps(0) = UD(0).pt2
        ps(1) = UD(UD.Length - 1).pt2
        ps(2) = UD(UD.Length - 1).pt1
        ps(3) = UD(0).pt1
        ps(4) = ps(0)

        Dim pts() As System.Drawing.Point = Nothing
        ' GraphicsPath.AddPolygon takes drawing points, so the double coordinates are converted
        ' first.
        ComponentMath.PsDblToPs(ps, pts)
        path.AddPolygon(pts)

    End Sub
    ''' <summary>
    ''' Outlines an arc grid using the innermost and outermost arcs plus the first and last radial
    ''' lines. After OrderAxesArcNum sorts by radius, those arcs are LengthCase(0) and the last
    ''' entry. If either array is Nothing, the path is left empty.
    ''' </summary>
    Private Sub GetArcPath(ByVal AngleCase() As AxesLineType, ByVal LengthCase() As AxesArcType, ByRef path As System.Drawing.Drawing2D.GraphicsPath)
        If AngleCase Is Nothing OrElse LengthCase Is Nothing Then Exit Sub
        ' Both arcs use the centre and angles of the first arc; only the radius changes for the
        ' outer one.
        Dim cenpt As CadLib.PointDouble = LengthCase(0).Ori
        Dim radius As Double = LengthCase(0).Radius
        Dim startang As Double = LengthCase(0).StartAng
        Dim endang As Double = LengthCase(0).EndAng
        ' AddArc takes the bounding square's top-left corner, its size and a sweep. For example,
        ' centre (1000, 2000) with radius 500 gives corner (500, 1500) and size 1000, and angles
        ' 30 to 120 give a sweep of 90.
        path.AddArc(CInt(cenpt.X - radius), CInt(cenpt.Y - radius), radius * 2, radius * 2, startang, endang - startang)

        radius = LengthCase(LengthCase.Length - 1).Radius
        path.AddArc(CInt(cenpt.X - radius), CInt(cenpt.Y - radius), radius * 2, radius * 2, startang, endang - startang)
        path.AddLine(ComponentMath.PointDblToPoint(AngleCase(0).pt1), ComponentMath.PointDblToPoint(AngleCase(0).pt2))
        path.AddLine(ComponentMath.PointDblToPoint(AngleCase(AngleCase.Length - 1).pt1), ComponentMath.PointDblToPoint(AngleCase(AngleCase.Length - 1).pt2))

    End Sub

    ''' <summary>
    ''' 判断指定的轴线是否存在
    ''' </summary>
    Private Function IsExistAxes(ByVal cadobj As CadLib.CadCore, ByVal PaperId As Integer, ByVal AxesID As Integer) As Boolean
        ' The layer number is derived from the paper id, so paper 3 gives 300001. The axis exists
        ' when at least one object on that layer matches field 2 against the negated id.
        Dim AxesLayerId As Integer = PaperId * 100000 + 1
        Dim fids() As Integer = Nothing
        cadobj.GetFidsByField(AxesLayerId, fids, 2, 0 - AxesID)
        If fids Is Nothing OrElse fids.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Copies the collection's lines into an array in collection order, growing the array by one
    ''' per item. A Nothing or empty collection leaves LRUD as Nothing.
    ''' </summary>
    Private Sub GetLRUDNum(ByVal col As Collection, ByRef LRUD() As AxesLineType)
        LRUD = Nothing
        If col Is Nothing Then Exit Sub
        Dim AxesLine As New AxesLineType
        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble
        Dim theGraphy As CadLib.GraphicsBlock = Nothing

        For Each loopAxes As AxesLineType In col
            AxesLine = loopAxes
            If LRUD Is Nothing Then
                ReDim LRUD(0)
            Else
                ReDim Preserve LRUD(LRUD.Length)
            End If
            LRUD(LRUD.Length - 1) = AxesLine
        Next

    End Sub
    ''' <summary>
    ''' Reads each fid through the shared cadObj and fno, keeps the lines that IsSameAngle matches
    ''' to txtAngle + txtEddy, labels them with the record caption, and sorts them. It depends on
    ''' InitAexs or InitAxesObj having set those fields for the current id.
    ''' </summary>
    Private Sub GetUDNum(ByVal fids() As Integer, ByRef UD() As AxesLineType)
        UD = Nothing
        If fids Is Nothing Then Exit Sub
        Dim AxesLine As New AxesLineType
        ' For example, txtAngle 90 and txtEddy 15 give 105, so only lines that
        ' ComponentMath.IsSameAngle matches to 105 degrees are kept.
        Dim theAng As Double = txtAngle + txtEddy
        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble
        Dim theGraphy As CadLib.GraphicsBlock = Nothing
        Dim graphyRec As New CadLib.GraphyRec
        ' Fids whose object cannot be read are skipped.
        For i As Integer = 0 To fids.Length - 1
            theGraphy = cadObj.GetObjValue(fno, fids(i), graphyRec)
            If theGraphy Is Nothing Then
                Continue For
            End If

            theGraphy.GetBegEndPoint(pt1, pt2)
            ' Objects at other angles are left out here; callers pass the same fids to GetLRNum,
            ' which checks them against txtEddy alone.
            If GraphicsMathLib.ComponentMath.IsSameAngle(theAng, GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2)) Then
                AxesLine.AxesNum = graphyRec.caption
                AxesLine.pt1 = pt1
                AxesLine.pt2 = pt2

                If UD Is Nothing Then
                    ReDim UD(0)
                Else
                    ReDim Preserve UD(UD.Length)
                End If
                UD(UD.Length - 1) = AxesLine
            Else

            End If
        Next

        ' Sorting runs even when no line matched; the sorter returns at once for Nothing or a
        ' single line.
        Call OrderAxesLineNum(UD)

    End Sub
    ''' <summary>
    ''' Mirror of GetUDNum that uses txtEddy alone as the target angle, so together the two calls
    ''' split one fid list into two direction sets.
    ''' </summary>
    Private Sub GetLRNum(ByVal fids() As Integer, ByRef LR() As AxesLineType)
        LR = Nothing
        If fids Is Nothing Then Exit Sub
        Dim AxesLine As New AxesLineType
        Dim theAng As Double = txtEddy
        Dim pt1 As New CadLib.PointDouble
        Dim pt2 As New CadLib.PointDouble
        ' The object is held as a polyline, so every fid passed here is expected to be a polyline.
        Dim theGraphy As CadLib.PolyLineBlock = Nothing
        Dim Rec1 As New CadLib.GraphyRec
        For i As Integer = 0 To fids.Length - 1
            theGraphy = cadObj.GetObjValue(fno, fids(i), Rec1)
            If theGraphy Is Nothing Then
                Continue For
            End If

            theGraphy.GetBegEndPoint(pt1, pt2)
            If GraphicsMathLib.ComponentMath.IsSameAngle(theAng, GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2)) Then
                AxesLine.AxesNum = Rec1.caption
                AxesLine.pt1 = pt1
                AxesLine.pt2 = pt2

                If LR Is Nothing Then
                    ReDim LR(0)
                Else
                    ReDim Preserve LR(LR.Length)
                End If
                LR(LR.Length - 1) = AxesLine
            Else

            End If
        Next

        Call OrderAxesLineNum(LR)

    End Sub
    ''' <summary>
    ''' Splits the fids into straight lines (AngleCase) and arcs (LengthCase), each labelled with
    ''' its caption. It then sorts the lines by side and the arcs by radius; other shapes are
    ''' ignored.
    ''' </summary>
    Private Sub GetAL(ByVal fids() As Integer, ByRef AngleCase() As AxesLineType, ByRef LengthCase() As AxesArcType)
        AngleCase = Nothing
        LengthCase = Nothing
        If fids Is Nothing Then Exit Sub
        Dim AxesLine As New AxesLineType
        Dim AxesArc As New AxesArcType

        Dim graphyRec As New CadLib.GraphyRec
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To fids.Length - 1
            theGraphy = cadObj.GetObjValue(fno, fids(i), graphyRec)
            If theGraphy Is Nothing Then
                Continue For
            End If

            ' Each polyline contributes its begin and end points as one radial line.
            If TypeOf theGraphy Is CadLib.PolyLineBlock Then
                theGraphy.GetBegEndPoint(AxesLine.pt1, AxesLine.pt2)
                AxesLine.AxesNum = graphyRec.caption
                If AngleCase Is Nothing Then
                    ReDim AngleCase(0)
                Else
                    ReDim Preserve AngleCase(AngleCase.Length)
                End If
                AngleCase(AngleCase.Length - 1) = AxesLine
            ElseIf TypeOf theGraphy Is CadLib.ArcBlock Then
                AxesArc.AxesNum = graphyRec.caption
                ' The centre and radius are derived from the arc's bounding rectangle by
                ' ComponentMath.
                AxesArc.Ori = ComponentMath.GetOriginPtByMbr(theGraphy.DblMbr)
                AxesArc.Radius = ComponentMath.GetRadiusByMbr(theGraphy.DblMbr)
                ' The stored angles are the arc's own angles reflected and swapped, so an arc from
                ' 30 to 120 is stored as 240 to 330. GetOrderLine applies the same transform to
                ' the arcs it reads.
                AxesArc.StartAng = 360 - CType(theGraphy, CadLib.ArcBlock).EndAng
                AxesArc.EndAng = 360 - CType(theGraphy, CadLib.ArcBlock).StartAng
                If LengthCase Is Nothing Then
                    ReDim LengthCase(0)
                Else
                    ReDim Preserve LengthCase(LengthCase.Length)
                End If
                LengthCase(LengthCase.Length - 1) = AxesArc
            Else

            End If

        Next

        ' Both sorters return at once on Nothing, so a grid with only lines or only arcs is
        ' handled.
        Call OrderAxesLineNum(AngleCase)
        Call OrderAxesArcNum(LengthCase)

    End Sub
    ''' <summary>
    ''' Computes the bounding box of every endpoint in every group into mbr, and returns that box as
    ''' a closed four-line path.
    ''' </summary>
    Private Function GetDblMbrPath(ByVal Objcol As Collection, ByRef mbr As CadLib.MBRDoubleVar) As System.Drawing.Drawing2D.GraphicsPath
        mbr = New CadLib.MBRDoubleVar()
        ' The minimums start at Double.MaxValue and the maximums at Double.MinValue, so the first
        ' point sets all four; with no lines they keep those starting values.
        mbr.XMin = Double.MaxValue
        mbr.YMin = Double.MaxValue
        mbr.XMax = Double.MinValue
        mbr.YMax = Double.MinValue

        Dim theLiveCaseCol As Collection
        For Each theLiveCaseCol In Objcol
            For Each theSubObj As AxesLineType In theLiveCaseCol
                ' For example, lines (0,0)-(10000,0) and (2000,-500)-(2000,8000) give XMin 0, XMax
                ' 10000, YMin -500 and YMax 8000.
                If mbr.XMin > theSubObj.pt1.X Then mbr.XMin = theSubObj.pt1.X
                If mbr.XMin > theSubObj.pt2.X Then mbr.XMin = theSubObj.pt2.X

                If mbr.XMax < theSubObj.pt1.X Then mbr.XMax = theSubObj.pt1.X
                If mbr.XMax < theSubObj.pt2.X Then mbr.XMax = theSubObj.pt2.X

                If mbr.YMin > theSubObj.pt1.Y Then mbr.YMin = theSubObj.pt1.Y
                If mbr.YMin > theSubObj.pt2.Y Then mbr.YMin = theSubObj.pt2.Y

                If mbr.YMax < theSubObj.pt1.Y Then mbr.YMax = theSubObj.pt1.Y
                If mbr.YMax < theSubObj.pt2.Y Then mbr.YMax = theSubObj.pt2.Y
            Next
        Next
        Dim theGraphyPath As New System.Drawing.Drawing2D.GraphicsPath
        ' The edges run top, right, bottom and then left, ending where the first one began.
        theGraphyPath.AddLine(mbr.XMin, mbr.YMax, mbr.XMax, mbr.YMax)
        theGraphyPath.AddLine(mbr.XMax, mbr.YMax, mbr.XMax, mbr.YMin)
        theGraphyPath.AddLine(mbr.XMax, mbr.YMin, mbr.XMin, mbr.YMin)
        theGraphyPath.AddLine(mbr.XMin, mbr.YMin, mbr.XMin, mbr.YMax)
        Return theGraphyPath
    End Function

    ''' <summary>
    ''' Loads every existing table id of the paper through the array helpers, without the zero-angle
    ''' collection path that InitAexs has. An entry is appended for each existing id, even when the
    ''' helpers return Nothing.
    ''' </summary>
    Public Sub InitAxesObj(ByVal theCadobj As CadLib.CadCore, ByVal PaperId As Integer, ByRef AxesArea() As AxesArea)
        cadObj = theCadobj
        ' Sets the shared cadObj and fno that GetUDNum, GetLRNum, GetAL and GetOrderLine read.
        fno = cadObj.GetRealFno(PaperId, 1)

        AxesArea = Nothing
        Dim AxesIdArray() As Integer = Nothing
        SqlDbOperating.DBOperationClass.GetTableID(AxesIdArray, PaperId)
        If AxesIdArray Is Nothing Then
            Exit Sub
        End If

        For i As Integer = 0 To AxesIdArray.Length - 1
            If IsExistAxes(cadObj, PaperId, AxesIdArray(i)) Then
                Call InitAxesInfo()
                Call SqlDbOperating.DBOperationClass.GetAxesInfoByID(AxesIdArray(i), txtAngle, txtEddy, AxesType)
                Dim fids() As Integer = Nothing
                ' fids may be Nothing here. The helpers then return Nothing arrays and the outline
                ' path stays empty.
                cadObj.GetFidsByField(fno, fids, 2, 0 - AxesIdArray(i))

                Dim UD() As AxesLineType = Nothing
                Dim LR() As AxesLineType = Nothing
                Dim AngleCase() As AxesLineType = Nothing
                Dim LengthCase() As AxesArcType = Nothing

                If AxesType = 1 Then
                    Call GetUDNum(fids, UD)
                    Call GetLRNum(fids, LR)
                Else
                    Call GetAL(fids, AngleCase, LengthCase)
                End If

                Dim path As New System.Drawing.Drawing2D.GraphicsPath

                GetAxesPathById(AxesIdArray(i), UD, LR, AngleCase, LengthCase, path)

                If AxesArea Is Nothing Then
                    ReDim AxesArea(0)
                Else
                    ReDim Preserve AxesArea(AxesArea.Length)
                End If
                AxesArea(AxesArea.Length - 1).Angle = AngleCase  '该张图所有的轴线夹角
                AxesArea(AxesArea.Length - 1).AxesType = AxesType
                AxesArea(AxesArea.Length - 1).Length = LengthCase
                AxesArea(AxesArea.Length - 1).LR = LR
                AxesArea(AxesArea.Length - 1).UD = UD
                AxesArea(AxesArea.Length - 1).path = path
            End If

        Next

    End Sub

    ''' <summary>
    ''' 最接近指定点的轴线
    ''' </summary>
    ''' <param name="fno">图层号</param>
    ''' <param name="fids">轴线的fid集合</param>
    Public Sub GetOrderLine(ByVal pt As CadLib.PointDouble, ByVal fno As Integer, ByVal fids() As Integer, ByRef minLength As Double, ByRef refid As Integer)

        ' Finds, among fids, the axis crossed by the horizontal through pt whose crossing lies at
        ' least minLength to the left of pt and closest to it. It returns that fid in refid and
        ' the gap in minLength. Objects are read through the shared cadObj, so a loader must have
        ' run first; the fno parameter is used here instead of the field.
        Dim theCadBase As CadLib.GraphicsBlock = Nothing
        Dim refFid As Integer = 0

        Dim pt1 As CadLib.PointDouble = pt
        ' pt1 and pt2 define the horizontal through pt for the intersection routines, with pt2
        ' placed 5000 to the right of pt.
        Dim pt2 As CadLib.PointDouble = pt
        pt2.X = pt2.X + 5000

        ' The gap to beat starts at Double.MaxValue, so the first qualifying crossing wins.
        Dim tempLength As Double = Double.MaxValue
        Dim rec As CadLib.GraphyRec

        For i As Integer = 0 To fids.Length - 1
            refFid = fids(i)
            theCadBase = cadObj.GetObjValue(fno, refFid)
            If theCadBase Is Nothing Then
                Continue For
            End If
            Dim linePt As CadLib.PointDouble = New CadLib.PointDouble
            If TypeOf theCadBase Is CadLib.PolyLineBlock Then
                ' Intersects the axis's first segment, ps(0) to ps(1), with the horizontal through
                ' pt.
                linePt = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(CType(theCadBase, CadLib.PolyLineBlock).ps(0), CType(theCadBase, CadLib.PolyLineBlock).ps(1), pt1, pt2)
                ' Crossings that IsBreakLine does not place on the polyline's first segment are
                ' ignored.
                If GraphicsMathLib.ComponentMath.IsBreakLine(CType(theCadBase, CadLib.PolyLineBlock).ps(0), CType(theCadBase, CadLib.PolyLineBlock).ps(1), linePt) = False Then
                    Continue For
                End If
                ' The gap is pt.X minus the crossing's X. With pt.X 10000 and minLength 0,
                ' crossings at 4000 and 7000 give gaps of 6000 and 3000, so the one at 7000 is
                ' chosen. Crossings to the right give negative gaps, which fail a non-negative
                ' minLength.
                If (pt.X - linePt.X) >= minLength Then
                    If pt.X - linePt.X < tempLength Then
                        tempLength = pt.X - linePt.X
                        refid = refFid
                    End If
                End If
            ElseIf TypeOf theCadBase Is CadLib.ArcBlock Then
                Dim intPts() As CadLib.PointDouble = Nothing
                Dim CenPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(theCadBase.DblMbr)
                Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(theCadBase.DblMbr)
                ' Arc angles are reflected and swapped in the same way GetAL stores them.
                Dim startang As Double = 360 - CType(theCadBase, CadLib.ArcBlock).EndAng
                Dim endang As Double = 360 - CType(theCadBase, CadLib.ArcBlock).StartAng

                ' Arcs with no intersection against the horizontal are skipped.
                GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(pt1, pt2, CenPt, radius, startang, endang, intPts)

                If intPts Is Nothing Then
                    Continue For
                End If

                ' Each intersection is checked against the arc's span by IsBreakArc and then
                ' compared using the same gap rule as the lines.
                For ig As Integer = 0 To intPts.Length - 1
                    If GraphicsMathLib.ComponentMath.IsBreakArc(GraphicsMathLib.ComponentMath.GetOriginPtByMbr(theCadBase.DblMbr), _
                                            GraphicsMathLib.ComponentMath.GetRadiusByMbr(theCadBase.DblMbr), 360 - CType(theCadBase, CadLib.ArcBlock).EndAng, _
                  360 - CType(theCadBase, CadLib.ArcBlock).StartAng, intPts(ig)) = False Then
                        Continue For
                    End If
                    linePt = intPts(ig)
                    If (pt.X - linePt.X) >= minLength Then
                        If pt.X - linePt.X < tempLength Then
                            tempLength = pt.X - linePt.X
                            refid = refFid
                        End If
                    End If
                Next
            Else

            End If
        Next
        ' refid is not cleared on entry. A caller that passes 0 can therefore detect no match by
        ' getting 0 back, with minLength unchanged.
        If refid = 0 Then
            Exit Sub
        End If
        rec = New CadLib.GraphyRec
        Call cadObj.GetRecByfid(fno, refid, rec)
        ' A record type other than 0 takes the gap directly; type 0 goes through the end-point
        ' check below.
        If rec.type <> 0 Then
            minLength = tempLength
        Else
            Dim theGraphy As CadLib.GraphicsBlock = cadObj.GetObjValue(fno, refid)
            If theGraphy Is Nothing Then
                Exit Sub
            End If
            Dim SPt As CadLib.PointDouble
            Dim lineSPt As CadLib.PointDouble, lineEPt As CadLib.PointDouble
            theGraphy.GetBegEndPoint(lineSPt, lineEPt)
            ' Picks the end with the larger Y, or for a level line the end with the smaller X, as
            ' the point passed to GetNeedLQPt.
            If lineSPt.Y > lineEPt.Y Then
                SPt = lineSPt
            ElseIf lineSPt.Y < lineEPt.Y Then
                SPt = lineEPt
            Else
                If lineSPt.X < lineEPt.X Then
                    SPt = lineSPt
                Else
                    SPt = lineEPt
                End If
            End If
            Dim newPt As CadLib.PointDouble = GraphicsMathLib.LayerObjectClass.GetNeedLQPt(cadObj, theGraphy, fno, SPt, True)
            ' The object is read again after GetNeedLQPt, before its end points are compared with
            ' the returned point. Both outcomes keep refid and set minLength to the found gap.
            theGraphy = cadObj.GetObjValue(fno, refid)
            theGraphy.GetBegEndPoint(lineSPt, lineEPt)
            If GraphicsMathLib.ComponentMath.IsSamePoint(lineSPt, newPt) Or GraphicsMathLib.ComponentMath.IsSamePoint(lineEPt, newPt) Then
                refid = refid
                minLength = tempLength
            Else

                refid = refid
                minLength = tempLength
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sorts the lines in place by pairwise exchange: for each pair i &lt; j, the two swap when
    ''' GetDirection reports 1 for line i's first point against line j. Nothing or a single line is
    ''' left unchanged.
    ''' </summary>
    Private Sub OrderAxesLineNum(ByRef Axeslines() As AxesLineType)
        If Axeslines Is Nothing Then
            Exit Sub
        End If

        Dim isFirst As Boolean = True
        If Axeslines.Length > 1 Then
            If Math.Abs((Axeslines(0).pt1.X + Axeslines(0).pt2.X) - (Axeslines(1).pt1.X + Axeslines(1).pt2.X)) < 0.1 Then
                isFirst = False
            Else
                isFirst = True
            End If
        Else
            Exit Sub
        End If

        Dim tempAxesLine As New AxesLineType()
        For i As Integer = 0 To Axeslines.Length - 2
            For j As Integer = i + 1 To Axeslines.Length - 1
                If GraphicsMathLib.ComponentMath.GetDirection(Axeslines(j).pt1, Axeslines(j).pt2, Axeslines(i).pt1) = 1 Then
                    tempAxesLine = Axeslines(i)
                    Axeslines(i) = Axeslines(j)
                    Axeslines(j) = tempAxesLine
                Else

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Exchange sort by radius, smallest first. Radii 9000, 3000, 6000 become 3000, 6000, 9000, and
    ''' GetArcPath and the arc labelling walks rely on this order.
    ''' </summary>
    Private Sub OrderAxesArcNum(ByRef AxesArcs() As AxesArcType)
        If AxesArcs Is Nothing Then
            Exit Sub
        End If
        Dim tempAxesLine As New AxesArcType()
        For i As Integer = 0 To AxesArcs.Length - 2
            For j As Integer = i + 1 To AxesArcs.Length - 1
                If AxesArcs(i).Radius > AxesArcs(j).Radius Then
                    tempAxesLine = AxesArcs(i)
                    AxesArcs(i) = AxesArcs(j)
                    AxesArcs(j) = tempAxesLine
                Else

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sorts the X and Y groups across the grid using the box from GetDblMbrPath. The collection is
    ''' returned unchanged unless both groups exist.
    ''' </summary>
    Private Sub OrderAxesLineNum(ByRef ObjCol As Collection, ByVal mbr As CadLib.MBRDoubleVar)
        If ObjCol Is Nothing Or ObjCol.Count = 0 Then
            Exit Sub
        End If

        If Not ObjCol.Contains("X") OrElse Not ObjCol.Contains("Y") Then
            Exit Sub
        End If
        'x
        Dim xcol As Collection = ObjCol.Item("X")
        ' The reference for the X group is the vertical through the box centre, from YMin to YMax,
        ' which no near-horizontal line runs parallel to.
        Dim xpt1 As CadLib.PointDouble
        Dim xpt2 As CadLib.PointDouble
        xpt1.Y = mbr.YMin
        xpt2.Y = mbr.YMax
        xpt1.X = (mbr.XMax + mbr.XMin) / 2
        xpt2.X = (mbr.XMax + mbr.XMin) / 2

        Dim ycol As Collection
        If xcol.Count > 1 Then
            Dim tempXArray(xcol.Count - 1) As AxesLineType
            For ig As Integer = 1 To xcol.Count
                tempXArray(ig - 1) = xcol.Item(ig)
            Next

            Dim tempAxesLine As New AxesLineType()
            For i As Integer = 0 To tempXArray.Length - 2
                For j As Integer = i + 1 To tempXArray.Length - 1
                    ' The six-point GetDirection compares where lines i and j cross the reference.
                    ' Swapping on 1 puts the X group in rising Y order, so lines crossing at Y
                    ' 8000, 0 and 4000 end up as 0, 4000, 8000.
                    If GetDirection(xpt1, xpt2, tempXArray(i).pt1, tempXArray(i).pt2, tempXArray(j).pt1, tempXArray(j).pt2) = 1 Then
                        tempAxesLine = tempXArray(i)
                        tempXArray(i) = tempXArray(j)
                        tempXArray(j) = tempAxesLine
                    Else

                    End If
                Next
            Next

            ' The sorted array is written back into the same collection object, so any references
            ' to it held elsewhere see the new order.
            xcol.Clear()
            For Each tempAxesLine In tempXArray
                xcol.Add(tempAxesLine)
            Next
        Else

        End If

        ' Removing and re-adding the key keeps the group under X. After both re-adds, the outer
        ' collection holds X before Y.
        ObjCol.Remove("X")
        ObjCol.Add(xcol, "X")
        'y
        ycol = New Collection()
        ycol.Clear()
        ycol = ObjCol.Item("Y")

        ' The reference for the Y group is the horizontal through the box centre, from XMin to
        ' XMax. Swapping on 1 leaves the Y group in rising X order.
        xpt1.X = mbr.XMin
        xpt2.X = mbr.XMax
        xpt1.Y = (mbr.YMax + mbr.YMin) / 2
        xpt2.Y = (mbr.YMax + mbr.YMin) / 2
        If ycol.Count > 1 Then
            Dim tempYArray(ycol.Count - 1) As AxesLineType
            For ig As Integer = 1 To ycol.Count
                tempYArray(ig - 1) = ycol.Item(ig)
            Next

            Dim tempAxesLine As New AxesLineType()
            For i As Integer = 0 To tempYArray.Length - 2
                For j As Integer = i + 1 To tempYArray.Length - 1
                    If GetDirection(xpt1, xpt2, tempYArray(i).pt1, tempYArray(i).pt2, tempYArray(j).pt1, tempYArray(j).pt2) = 1 Then
                        tempAxesLine = tempYArray(i)
                        tempYArray(i) = tempYArray(j)
                        tempYArray(j) = tempAxesLine
                    Else

                    End If
                Next
            Next
            ycol.Clear()
            For Each tempAxesLine In tempYArray
                ycol.Add(tempAxesLine)
            Next
        End If

        ObjCol.Remove("Y")
        ObjCol.Add(ycol, "Y")
    End Sub
    ''' <summary>
    ''' Labels a point set by walking the sorted lines from first to last with GetDirection. Points
    ''' before the first line give its name &amp; 外, points between two lines give start~end, and
    ''' points past the last line give name &amp; 外 or start~name &amp; 外. orderstr collects 1-based
    ''' indices, using 0 for before the first line and Length + 1 for past the last.
    ''' </summary>
    Public Sub GetAxesNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String, ByRef axesLine As AxesLineType)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        ' All points are on the negative side of the first line, so they lie outside the grid
        ' before it. orderstr is 0 and axesLine receives the first line.
        If StartDirection = -1 Then
            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            axesLine = AxesLines(0)
            Exit Sub
        ElseIf StartDirection = 0 Then
            ' Points straddling the first line start from its outside label, and the walk then
            ' treats them as being on its positive side.
            StartAxes = AxesLines(0).AxesNum & "外"
            orderstr = 0
            StartDirection = 1
        Else
            ' Points on the positive side, or all lying on the first line, start the span at the
            ' first line with index 1. In the on-line case, the first line's name is the answer.
            StartAxes = AxesLines(0).AxesNum
            orderstr = 1
        End If
        If StartDirection = 2 Then
            AxesNum = StartAxes
            Exit Sub
        End If
        ' For example, with lines A, B, C and points beyond A and B but before C, B replaces A as
        ' the start with orderstr 2, and C's side flip gives B~C with orderstr 2-3. A line the
        ' points straddle (direction 0) changes nothing.
        For i As Integer = 1 To AxesLines.Length - 1
            Dim direction As Integer = GetDirection(AxesLines(i).pt1, AxesLines(i).pt2, Ps)
            ' Points lying on this line take its name and its 1-based index directly.
            If direction = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            ElseIf StartDirection * direction = -1 Then
                EndAxes = AxesLines(i).AxesNum
                AxesNum = StartAxes & "~" & EndAxes
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                StartAxes = AxesLines(i).AxesNum
                orderstr = i + 1
            Else

            End If
        Next

        ' No sign change was found, so the points lie past the last line. The label ends with 外
        ' and orderstr ends with Length + 1: for example, three lines with the start at C give C外
        ' and 3-4, and axesLine receives the last line.
        If StartAxes IsNot Nothing Then
            If StartAxes = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
                axesLine = AxesLines(AxesLines.Length - 1)
            Else
                AxesNum = StartAxes & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If

            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If

    End Sub

    ''' <summary>
    ''' Variant of the point-set walk whose labels carry the distance from CenPt to the line, as
    ''' name+distance or name-distance, instead of the 外 marker.
    ''' </summary>
    Public Sub GetAxesNum1(ByVal AxesLines() As AxesLineType, ByVal Ps() As CadLib.PointDouble, ByVal CenPt As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)

        If StartDirection = -1 Then
            ' Before the first line, the distance is negated and appended, so a gap of 1500 gives
            ' A-1500.
            Dim dist As Integer = 0 - CInt(ComponentMath.GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, CenPt))
            AxesNum = AxesLines(0).AxesNum & dist
            orderstr = 0
            Exit Sub
        End If
        ' Straddling the first line gives a start of name-distance and the walk continues as if on
        ' the positive side. Lying wholly on the positive side gives name+distance at once.
        If StartDirection = 0 Then
            Dim dist As Integer = ComponentMath.GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, CenPt)
            StartAxes = AxesLines(0).AxesNum & "-" & dist
            orderstr = 0
            StartDirection = 1
        ElseIf StartDirection = 1 Then
            Dim dist As Integer = ComponentMath.GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, CenPt)
            AxesNum = AxesLines(0).AxesNum & "+" & dist
            orderstr = 0
        Else
            AxesNum = StartAxes
            orderstr = 1
            Exit Sub
        End If

        Dim i As Integer = 0
        For i = 1 To AxesLines.Length - 1
            Dim direction As Integer = GetDirection(AxesLines(i).pt1, AxesLines(i).pt2, Ps)
            If direction = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            ElseIf StartDirection * direction = -1 Then
                AxesNum = StartAxes
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                ' Each line the points are still beyond replaces the start with its name, a +, and
                ' the negated distance.
                Dim dist As Integer = 0 - CInt(ComponentMath.GetPtToLine(AxesLines(i).pt1, AxesLines(i).pt2, CenPt))
                StartAxes = AxesLines(i).AxesNum & "+" & dist
                orderstr = i + 1
            Else

            End If
        Next

        ' Past the last line, the label ends with the last line's name and its + distance from
        ' CenPt.
        If StartAxes IsNot Nothing Then
            If StartAxes = AxesLines(AxesLines.Length - 1).AxesNum Then
                Dim dist As Integer = ComponentMath.GetPtToLine(AxesLines(AxesLines.Length - 1).pt1, AxesLines(AxesLines.Length - 1).pt2, CenPt)
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "+" & dist
            Else
                Dim dist As Integer = ComponentMath.GetPtToLine(AxesLines(AxesLines.Length - 1).pt1, AxesLines(AxesLines.Length - 1).pt2, CenPt)
                AxesNum = StartAxes & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "+" & dist
            End If

            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If
    End Sub

    ''' <summary>
    ''' Same walk as the five-argument overload, but without returning the boundary line.
    ''' GetLineAreaAxesNum and GetSamllAreaAxesNum fall back to this one.
    ''' </summary>
    Public Sub GetAxesNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        If StartDirection = -1 Then
            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            Exit Sub
        ElseIf StartDirection = 0 Then
            StartAxes = AxesLines(0).AxesNum & "外"
            orderstr = 0
            StartDirection = 1
        Else
            StartAxes = AxesLines(0).AxesNum
            orderstr = 1
        End If
        If StartDirection = 2 Then
            AxesNum = StartAxes
            Exit Sub
        End If

        Dim k As Integer = 0
        For k = 1 To AxesLines.Length - 1
            Dim direction As Integer = GetDirection(AxesLines(k).pt1, AxesLines(k).pt2, Ps)
            If direction = 2 Then
                AxesNum = AxesLines(k).AxesNum
                orderstr = k + 1
                Exit Sub
            ElseIf StartDirection * direction = -1 Then
                EndAxes = AxesLines(k).AxesNum
                AxesNum = StartAxes & "~" & EndAxes
                orderstr = orderstr & "-" & k + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                StartAxes = AxesLines(k).AxesNum
                orderstr = k + 1
            Else

            End If
        Next

        If StartAxes IsNot Nothing Then
            If StartAxes = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
            Else
                AxesNum = StartAxes & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If

            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If

    End Sub
    ''' <summary>
    ''' 获取Z轴线编号
    ''' </summary>
    ''' <param name="pt">节点</param>
    Public Sub GetAxesNum(ByVal AxesLines() As AxesLineType, ByVal pt As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing Then
            Exit Sub
        End If

        Dim dist As Double = 0
        Dim StartDirection As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, pt, dist)
        ' Before the first line, the label is the name, a minus and the rounded distance, with
        ' orderstr 0.
        If StartDirection = -1 Then
            AxesNum = AxesLines(0).AxesNum & "-" & CInt(dist)
            orderstr = 0
            Exit Sub
        ElseIf StartDirection = 0 Then
            ' A result of 0 needs the point to be within 1 of the line's X or Y without lying on
            ' it, and it is labelled as the positive side.
            AxesNum = AxesLines(0).AxesNum & "+" & CInt(dist)
            orderstr = 1
            StartDirection = 1
        ElseIf StartDirection = 1 Then
            AxesNum = AxesLines(0).AxesNum & "+" & CInt(dist)
            orderstr = 1
        ElseIf StartDirection = 2 Then
            AxesNum = AxesLines(0).AxesNum
            orderstr = 1
            Exit Sub
        End If

        Dim i As Integer = 0
        Dim maxDist As Double
        ' For example, take vertical lines A at X 0 and B at X 6000 with the point at X 4500. A
        ' gives A+4500; B is on the other side at 1500, which is smaller, so the result is B-1500
        ' with orderstr 1-2. At X 2000, B's 4000 is not smaller, so A+2000 stays.
        For i = 1 To AxesLines.Length - 1
            Dim direction As Integer = GetDirection(AxesLines(i).pt1, AxesLines(i).pt2, pt, maxDist)
            If direction = 2 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit For
            ElseIf StartDirection * direction = -1 Then
                ' The later line's label is used only when that line is nearer by at least 1.
                If maxDist < dist AndAlso Math.Abs(maxDist - dist) >= 1 Then
                    AxesNum = AxesLines(i).AxesNum & "-" & CInt(maxDist)
                End If
                orderstr = orderstr & "-" & i + 1
                Exit For
            ElseIf StartDirection * direction = 1 Then
                ' The point is still on the positive side, so this line becomes the reference and
                ' its distance becomes the one to beat.
                AxesNum = AxesLines(i).AxesNum & "+" & CInt(maxDist)
                dist = maxDist
                orderstr = i + 1
            Else

            End If
        Next

    End Sub

    ''' <summary>
    ''' 配筋表轴线编号
    ''' </summary>
    ''' <param name="verticalOrHorizontal">配筋图形方向，竖向或横向</param>
    Public Sub GetAxesNumRebar(ByVal AxesLines() As AxesLineType, ByVal verticalOrHorizontal As String, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)


        Dim mostLeftPt As CadLib.PointDouble = New CadLib.PointDouble
        Dim mostRightPt As CadLib.PointDouble = New CadLib.PointDouble
        ' The extreme points come from GetPsMostLeftRightPt and depend on the direction string.
        GetPsMostLeftRightPt(Ps, verticalOrHorizontal, mostLeftPt, mostRightPt)

        Dim dist1 As Integer = 0
        Dim dist2 As Integer = 0

        If StartDirection = -1 Then

            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            Exit Sub
        ElseIf StartDirection = 0 Then
            StartAxes = AxesLines(0).AxesNum & "外"
            orderstr = 0
            StartDirection = 1
        Else
            ' Distances are converted to Integer before being written into the label.
            dist1 = ComponentMath.GetPtToLine(AxesLines(0).pt1, AxesLines(0).pt2, mostLeftPt)
            StartAxes = AxesLines(0).AxesNum & "+" & dist1.ToString
            orderstr = 1
        End If
        If StartDirection = 2 Then
            AxesNum = StartAxes
            Exit Sub
        End If

        Dim k As Integer = 0
        For k = 1 To AxesLines.Length - 1
            Dim direction As Integer = GetDirection(AxesLines(k).pt1, AxesLines(k).pt2, Ps)
            If direction = 2 Then
                AxesNum = AxesLines(k).AxesNum
                orderstr = k + 1
                Exit Sub
            ElseIf StartDirection * direction = -1 Then
                dist2 = ComponentMath.GetPtToLine(AxesLines(k).pt1, AxesLines(k).pt2, mostRightPt)
                EndAxes = AxesLines(k).AxesNum & "-" & dist2.ToString
                AxesNum = StartAxes & "~" & EndAxes
                orderstr = orderstr & "-" & k + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                dist1 = ComponentMath.GetPtToLine(AxesLines(k).pt1, AxesLines(k).pt2, mostLeftPt)
                StartAxes = AxesLines(k).AxesNum & "+" & dist1.ToString
                orderstr = k + 1
            Else

            End If
        Next

        If StartAxes IsNot Nothing Then
            If StartAxes = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
            Else
                AxesNum = StartAxes & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If

            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If
    End Sub

    ''' <summary>
    ''' Same walk as GetAxesNum but using GetBoardDirection, which treats points within 100 of a
    ''' line as lying on it, so points close to an axis resolve to that single axis.
    ''' </summary>
    Public Sub GetAxesBoardNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetBoardDirection(AxesLines(0).pt1, AxesLines(0).pt2, Ps)
        If StartDirection = -1 Then
            AxesNum = AxesLines(0).AxesNum & "外"
            orderstr = 0
            Exit Sub
        ElseIf StartDirection = 0 Then
            StartAxes = AxesLines(0).AxesNum & "外"
            orderstr = 0
            StartDirection = 1
        Else
            StartAxes = AxesLines(0).AxesNum
            orderstr = 1
        End If
        If StartDirection = 2 Then
            AxesNum = StartAxes
            Exit Sub
        End If

        Dim k As Integer = 0
        For k = 1 To AxesLines.Length - 1
            Dim direction As Integer = GetBoardDirection(AxesLines(k).pt1, AxesLines(k).pt2, Ps)
            If direction = 2 Then
                AxesNum = AxesLines(k).AxesNum
                orderstr = k + 1
                Exit Sub
            ElseIf StartDirection * direction = -1 Then
                EndAxes = AxesLines(k).AxesNum
                AxesNum = StartAxes & "~" & EndAxes
                orderstr = orderstr & "-" & k + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                StartAxes = AxesLines(k).AxesNum
                orderstr = k + 1
            Else

            End If
        Next

        If StartAxes IsNot Nothing Then
            If StartAxes = AxesLines(AxesLines.Length - 1).AxesNum Then
                AxesNum = AxesLines(AxesLines.Length - 1).AxesNum & "外"
            Else
                AxesNum = StartAxes & "~" & AxesLines(AxesLines.Length - 1).AxesNum & "外"
            End If

            orderstr = orderstr & "-" & AxesLines.Length + 1
        End If

    End Sub

    ''' <summary>
    ''' Labels a point set against arcs sorted by radius. The walk outwards keeps the last arc the
    ''' points are outside of and stops at the first arc they are inside, giving start~end. Points
    ''' touching or straddling the first arc return Nothing.
    ''' </summary>
    Public Sub GetArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesArcs Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetDirection(AxesArcs(0).Ori, AxesArcs(0).Radius, Ps)
        ' A result of 0 covers points within 1 of the first arc or points on both sides of it.
        If StartDirection = 0 Then
            Exit Sub
        Else
            StartAxes = AxesArcs(0).AxesNum
        End If

        ' For example, with radii 3000, 6000 and 9000 and points 7000 to 8000 from the centre, the
        ' points are outside the first two arcs and inside the third. That gives the second and
        ' third names joined by ~, with orderstr 2-3. Without a side change, AxesNum stays
        ' Nothing.
        For i As Integer = 1 To AxesArcs.Length - 1
            Dim direction As Integer = GetDirection(AxesArcs(i).Ori, AxesArcs(i).Radius, Ps)
            If StartDirection * direction = -1 Then
                EndAxes = AxesArcs(i).AxesNum
                AxesNum = StartAxes & "~" & EndAxes
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                StartAxes = AxesArcs(i).AxesNum
                orderstr = i + 1
            Else

            End If
        Next
    End Sub
    ''' <summary>
    ''' Labels one point against arcs by appending its distance from the arc centre. The first arc's
    ''' label uses - when the point is inside it and + when outside; later arcs always use +. A
    ''' point on the first arc gets the bare name.
    ''' </summary>
    Public Sub GetArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal pt As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesArcs Is Nothing Then
            Exit Sub
        End If

        Dim dist As Double = 0
        ' dist here is the point's distance from the centre, not from the arc, and it drops to 0
        ' when the point lies on the first arc.
        Dim StartDirection As Integer = GetDirection(AxesArcs(0).Ori, AxesArcs(0).Radius, pt, dist)
        If StartDirection = 1 Then
            AxesNum = AxesArcs(0).AxesNum & "+" & CInt(dist)
            orderstr = 1
        ElseIf StartDirection = 2 Then
            AxesNum = AxesArcs(0).AxesNum
            orderstr = 1
        ElseIf StartDirection = -1 Then
            AxesNum = AxesArcs(0).AxesNum & "-" & CInt(dist)
            orderstr = 1
            Exit Sub
        End If

        Dim maxDist As Double
        For i As Integer = 1 To AxesArcs.Length - 1
            Dim direction As Integer = GetDirection(AxesArcs(i).Ori, AxesArcs(i).Radius, pt, maxDist)
            ' Crossing into a later arc replaces the label only when that distance is smaller by
            ' at least 1.
            If StartDirection * direction = -1 Then
                If maxDist < dist AndAlso Math.Abs(maxDist - dist) >= 1 Then
                    AxesNum = AxesArcs(i).AxesNum & "+" & CInt(maxDist)
                End If
                orderstr = orderstr & "-" & i + 1
                Exit For
            ElseIf StartDirection * direction = 1 Then
                AxesNum = AxesArcs(i).AxesNum & "+" & CInt(maxDist)
                dist = maxDist
                orderstr = i + 1
            Else

            End If
        Next
    End Sub

    ''' <summary>
    ''' Same walk as the arc overload that takes a point set, kept under its own name.
    ''' </summary>
    Public Sub GetArcAxesNumRebar(ByVal AxesArcs() As AxesArcType, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesArcs Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim StartAxes As String = Nothing
        Dim EndAxes As String = Nothing
        Dim StartDirection As Integer = GetDirection(AxesArcs(0).Ori, AxesArcs(0).Radius, Ps)
        If StartDirection = 0 Then
            Exit Sub
        Else
            StartAxes = AxesArcs(0).AxesNum
        End If

        For i As Integer = 1 To AxesArcs.Length - 1
            Dim direction As Integer = GetDirection(AxesArcs(i).Ori, AxesArcs(i).Radius, Ps)
            If StartDirection * direction = -1 Then
                EndAxes = AxesArcs(i).AxesNum
                AxesNum = StartAxes & "~" & EndAxes
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            ElseIf StartDirection * direction = 1 Then
                StartAxes = AxesArcs(i).AxesNum
                orderstr = i + 1
            Else

            End If
        Next
    End Sub

    ''' <summary>
    ''' Labels a point set against radial lines. It finds the common centre, takes the range of
    ''' angles from the points to that centre, and reports the last line below that range and the
    ''' first line above it as start~end.
    ''' </summary>
    Public Sub GetArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim CenPt As New CadLib.PointDouble
        ' If the first line and the reversed second line have angles within 1 of each other, they
        ' are parallel and the centre is the rounded midpoint of their pt1 points; otherwise the
        ' centre is the intersection of the two lines. At least two lines are needed.
        If Math.Abs(ComponentMath.GetLineAngle(AxesLines(0).pt1, AxesLines(0).pt2) - ComponentMath.GetLineAngle(AxesLines(1).pt2, AxesLines(1).pt1)) < 1 Then
            CenPt.X = CInt((AxesLines(0).pt1.X + AxesLines(1).pt1.X) / 2)
            CenPt.Y = CInt((AxesLines(0).pt1.Y + AxesLines(1).pt1.Y) / 2)
        Else
            CenPt = ComponentMath.GetTowLineIntersecPt(AxesLines(0).pt1, AxesLines(0).pt2, AxesLines(1).pt1, AxesLines(1).pt2)
        End If
        Dim Ang1 As Double = ComponentMath.GetLineAngle(Ps(0), CenPt)
        Dim Ang2 As Double = Ang1
        Dim Ang As Double = 0
        ' Ang1 and Ang2 end up as the smallest and largest point-to-centre angles.
        For i As Integer = 1 To Ps.Length - 1
            Ang = ComponentMath.GetLineAngle(Ps(i), CenPt)
            If Ang < Ang1 Then
                Ang1 = Ang
            End If
            If Ang > Ang2 Then
                Ang2 = Ang
            End If
        Next

        Dim Start As String = Nothing
        Dim En As String = Nothing
        ' For example, with point angles 40 to 55 and lines at 30, 45 and 60, the line at 30 sets
        ' the start, the line at 45 falls inside the range and is skipped, and the line at 60
        ' closes the label with orderstr 1-3. If no line lies above the range, AxesNum stays
        ' Nothing.
        For i As Integer = 0 To AxesLines.Length - 1
            Ang = ComponentMath.GetLineAngle(AxesLines(i).pt2, AxesLines(i).pt1)
            If Ang < Ang1 Then
                Start = AxesLines(i).AxesNum
                orderstr = i + 1
            ElseIf Ang > Ang2 Then
                En = AxesLines(i).AxesNum
                AxesNum = Start & "~" & En
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
        Next

    End Sub
    ''' <summary>
    ''' Single-point version for radial lines. A line within 1 of the point gives its bare name, and
    ''' lines at smaller angles give name+distance. The first line at a larger angle gives
    ''' name-distance when it is nearer by at least 1.
    ''' </summary>
    Public Sub GetArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal pt As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing Then
            Exit Sub
        End If

        Dim CenPt As New CadLib.PointDouble
        If Math.Abs(ComponentMath.GetLineAngle(AxesLines(0).pt1, AxesLines(0).pt2) - ComponentMath.GetLineAngle(AxesLines(1).pt2, AxesLines(1).pt1)) < 1 Then
            CenPt.X = CInt((AxesLines(0).pt1.X + AxesLines(1).pt1.X) / 2)
            CenPt.Y = CInt((AxesLines(0).pt1.Y + AxesLines(1).pt1.Y) / 2)
        Else
            CenPt = ComponentMath.GetTowLineIntersecPt(AxesLines(0).pt1, AxesLines(0).pt2, AxesLines(1).pt1, AxesLines(1).pt2)
        End If

        ' The point's angle to the centre splits the lines into those before it and those after
        ' it.
        Dim Ang1 As Double = ComponentMath.GetLineAngle(pt, CenPt)
        Dim Ang As Double = 0
        Dim dist As Double = 0
        Dim mindist As Double = 0
        For i As Integer = 0 To AxesLines.Length - 1
            ' The distance from the point to each radial line decides first whether the point lies
            ' on that line.
            dist = ComponentMath.GetPtToLine(AxesLines(i).pt2, AxesLines(i).pt1, pt)
            If dist < 1 Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            Else
                Ang = ComponentMath.GetLineAngle(AxesLines(i).pt2, AxesLines(i).pt1)
                If Ang < Ang1 Then
                    AxesNum = AxesLines(i).AxesNum & "+" & CInt(dist)
                    mindist = dist
                    orderstr = i + 1
                ElseIf Ang > Ang1 Then
                    If dist < mindist AndAlso Math.Abs(dist - mindist) >= 1 Then
                        AxesNum = AxesLines(i).AxesNum & "-" & CInt(dist)
                    End If
                    orderstr = orderstr & "-" & i + 1
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same angular walk as the radial point-set overload. The start label carries + and the
    ''' distance to the leftmost point, and the end label carries - and the distance to the
    ''' rightmost point, both taken from GetPsMostLeftRightPt.
    ''' </summary>
    Public Sub GetArcAxesNumRebar(ByVal AxesLines() As AxesLineType, ByVal verticalOrHorizontal As String, ByVal Ps() As CadLib.PointDouble, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse Ps Is Nothing Then
            Exit Sub
        End If

        Dim CenPt As New CadLib.PointDouble
        If Math.Abs(ComponentMath.GetLineAngle(AxesLines(0).pt1, AxesLines(0).pt2) - ComponentMath.GetLineAngle(AxesLines(1).pt2, AxesLines(1).pt1)) < 1 Then
            CenPt.X = CInt((AxesLines(0).pt1.X + AxesLines(1).pt1.X) / 2)
            CenPt.Y = CInt((AxesLines(0).pt1.Y + AxesLines(1).pt1.Y) / 2)
        Else
            CenPt = ComponentMath.GetTowLineIntersecPt(AxesLines(0).pt1, AxesLines(0).pt2, AxesLines(1).pt1, AxesLines(1).pt2)
        End If
        Dim Ang1 As Double = ComponentMath.GetLineAngle(Ps(0), CenPt)
        Dim Ang2 As Double = Ang1
        Dim Ang As Double = 0
        For i As Integer = 1 To Ps.Length - 1
            Ang = ComponentMath.GetLineAngle(Ps(i), CenPt)
            If Ang < Ang1 Then
                Ang1 = Ang
            End If
            If Ang > Ang2 Then
                Ang2 = Ang
            End If
        Next

        Dim Start As String = Nothing
        Dim En As String = Nothing

        Dim mostLeftPt As CadLib.PointDouble = New CadLib.PointDouble
        Dim mostRightPt As CadLib.PointDouble = New CadLib.PointDouble
        GetPsMostLeftRightPt(Ps, verticalOrHorizontal, mostLeftPt, mostRightPt)
        Dim dist1 As Integer = 0
        Dim dist2 As Integer = 0

        For i As Integer = 0 To AxesLines.Length - 1
            Ang = ComponentMath.GetLineAngle(AxesLines(i).pt2, AxesLines(i).pt1)
            If Ang < Ang1 Then
                dist1 = ComponentMath.GetPtToLine(AxesLines(i).pt1, AxesLines(i).pt2, mostLeftPt)
                Start = AxesLines(i).AxesNum & "+" & dist1.ToString
                orderstr = i + 1
            ElseIf Ang > Ang2 Then
                dist2 = ComponentMath.GetPtToLine(AxesLines(i).pt1, AxesLines(i).pt2, mostRightPt)
                En = AxesLines(i).AxesNum & "-" & dist2.ToString
                AxesNum = Start & "~" & En
                orderstr = orderstr & "-" & i + 1
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' First looks for a line axis that intersects the graphic and runs in the same direction as
    ''' it, and answers with that axis alone. Otherwise the graphic's sample points from GetObjPs go
    ''' through the point-set GetAxesNum.
    ''' </summary>
    Public Sub GetLineAreaAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.GraphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse graphy Is Nothing Then
            Exit Sub
        End If
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To AxesLines.Length - 1
            ' Each axis is rebuilt as a temporary line graphic so the library's intersection test
            ' can compare it with the shape.
            theGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If GraphicsMathLib.LayerObjectClass.IsIntersection(theGraphy, graphy) Then
                ' The direct match also requires IsSameDirect to accept the shape and the axis
                ' together.
                If GraphicsMathLib.ComponentMath.IsSameDirect(graphy, theGraphy) Then
                    AxesNum = AxesLines(i).AxesNum
                    orderstr = i + 1
                    Exit Sub
                End If
            End If
        Next
        Dim Ps() As CadLib.PointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    ''' <summary>
    ''' Arc version: an arc axis that intersects the graphic and runs in the same direction wins;
    ''' otherwise the sample points go through the arc point-set labelling.
    ''' </summary>
    Public Sub GetLineAreaArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal graphy As CadLib.GraphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesArcs Is Nothing OrElse graphy Is Nothing Then
            Exit Sub
        End If
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To AxesArcs.Length - 1
            ' Each arc axis is rebuilt as a temporary graphic from its stored centre, radius and
            ' angles for the intersection test.
            theGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AxesArcs(i).Ori, AxesArcs(i).Radius, AxesArcs(i).StartAng, AxesArcs(i).EndAng)
            If GraphicsMathLib.LayerObjectClass.IsIntersection(theGraphy, graphy) Then
                If GraphicsMathLib.ComponentMath.IsSameDirect(graphy, theGraphy) Then
                    AxesNum = AxesArcs(i).AxesNum
                    orderstr = i + 1
                    Exit Sub
                End If
            End If
        Next

        Dim Ps() As CadLib.PointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesArcs, Ps, AxesNum, orderstr)

    End Sub
    ''' <summary>
    ''' Radial-line version: the same direct match is tried first, then the angular walk over the
    ''' sample points.
    ''' </summary>
    Public Sub GetLineAreaArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.GraphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse graphy Is Nothing Then
            Exit Sub
        End If
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To AxesLines.Length - 1
            theGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If GraphicsMathLib.LayerObjectClass.IsIntersection(theGraphy, graphy) Then
                If GraphicsMathLib.ComponentMath.IsSameDirect(graphy, theGraphy) Then
                    AxesNum = AxesLines(i).AxesNum
                    orderstr = i + 1
                    Exit Sub
                End If
            End If
        Next
        Dim Ps() As CadLib.PointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    ''' <summary>
    ''' Looser than GetLineAreaAxesNum: the first line axis that merely intersects the graphic is
    ''' the answer, with no direction check.
    ''' </summary>
    Public Sub GetSamllAreaAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.GraphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse graphy Is Nothing Then
            Exit Sub
        End If
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To AxesLines.Length - 1
            theGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If GraphicsMathLib.LayerObjectClass.IsIntersection(theGraphy, graphy) Then

                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If
        Next
        Dim Ps() As CadLib.PointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    ''' <summary>
    ''' Arc version of the intersect-only match, falling back to the arc point-set walk.
    ''' </summary>
    Public Sub GetSmallAreaArcAxesNum(ByVal AxesArcs() As AxesArcType, ByVal graphy As CadLib.GraphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesArcs Is Nothing OrElse graphy Is Nothing Then
            Exit Sub
        End If
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To AxesArcs.Length - 1
            theGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AxesArcs(i).Ori, AxesArcs(i).Radius, AxesArcs(i).StartAng, AxesArcs(i).EndAng)
            If GraphicsMathLib.LayerObjectClass.IsIntersection(theGraphy, graphy) Then
                AxesNum = AxesArcs(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If
        Next

        Dim Ps() As CadLib.PointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesArcs, Ps, AxesNum, orderstr)

    End Sub
    ''' <summary>
    ''' Radial-line version of the intersect-only match, falling back to the angular walk.
    ''' </summary>
    Public Sub GetSmallAreaArcAxesNum(ByVal AxesLines() As AxesLineType, ByVal graphy As CadLib.GraphicsBlock, ByRef AxesNum As String, ByRef orderstr As String)
        AxesNum = Nothing
        If AxesLines Is Nothing OrElse graphy Is Nothing Then
            Exit Sub
        End If
        Dim theGraphy As CadLib.GraphicsBlock
        For i As Integer = 0 To AxesLines.Length - 1
            theGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AxesLines(i).pt1, AxesLines(i).pt2)
            If GraphicsMathLib.LayerObjectClass.IsIntersection(theGraphy, graphy) Then
                AxesNum = AxesLines(i).AxesNum
                orderstr = i + 1
                Exit Sub
            End If
        Next

        Dim Ps() As CadLib.PointDouble = Nothing
        Call GetObjPs(graphy, Ps)
        Call GetArcAxesNum(AxesLines, Ps, AxesNum, orderstr)
    End Sub

    ''' <summary>
    ''' 直线轴网
    ''' </summary>
    ''' <param name="pt1">直线起点</param>
    ''' <param name="pt2">直线终点</param>
    Private Function GetDirection(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal linept3 As CadLib.PointDouble, ByVal linept4 As CadLib.PointDouble) As Integer
        Dim Ps1 As CadLib.PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, linept1, linept2)
        Dim Ps2 As CadLib.PointDouble = ComponentMath.GetTowLineIntersecPt(pt1, pt2, linept3, linept4)
        ' For example, with a vertical reference, lines crossing it at Y 8000 and Y 0 return 1, so
        ' the sorter swaps them.
        If Math.Abs(pt1.X - pt2.X) < 0.1 Then
            If Ps1.Y > Ps2.Y Then
                Return 1
            Else
                Return -1
            End If
        Else
            If Ps1.X > Ps2.X Then
                Return 1
            Else
                Return -1
            End If
        End If

    End Function

    ''' <summary>
    ''' 得到方向
    ''' </summary>
    ''' <param name="pt1">
    ''' 起点
    ''' </param>
    ''' <param name="pt2">
    ''' 终点
    ''' </param>
    ''' <param name="Ps">
    ''' 点数组
    ''' </param>
    ''' <returns>
    ''' 0表示有节点在线上，-1表示所有的节点都在线的下方或者左方，1表示所有的节点都在线的上方或者右方,2表示所有节点在线上
    ''' </returns>
    Private Function GetDirection(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Ps() As CadLib.PointDouble) As Integer
        ' A VB For loop that finishes leaves i at Ps.Length, while Exit For leaves it at the first
        ' point off the line. The test after the loops therefore tells whether every point is
        ' within 1 of the line. An empty array leaves i at 0 and also returns 2.
        Dim i As Integer = 0
        ' Near-vertical and near-horizontal lines are tested on X or Y alone. Slanted lines use
        ' the vertical offset from the line at the point's X.
        If Math.Abs(pt1.X - pt2.X) < 1 Then

            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).X - pt1.X) < 1 Then
                    Continue For
                Else
                    Exit For
                End If
            Next

        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y) < 1 Then
                    Continue For
                Else
                    Exit For
                End If
            Next
        Else

            For i = 0 To Ps.Length - 1
                ' The offset is the point's Y minus the line's Y at the point's X, using the slope
                ' from pt1 to pt2.
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) <= 1 Then
                    Continue For
                Else
                    Exit For
                End If
            Next

        End If

        If i >= Ps.Length Then
            Return 2
        End If

        ' Second pass: points at least 1 off a vertical or horizontal line, or more than 3 off a
        ' slanted one, vote for a side, and points inside those bands are ignored. The first vote
        ' that disagrees with an earlier one returns 0.
        Dim direct As Integer = 0
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            For i = 0 To Ps.Length - 1
                If pt1.X - 1 >= Ps(i).X Then
                    If direct = 1 Then
                        Return 0
                    End If
                    direct = -1
                ElseIf pt1.X + 1 <= Ps(i).X Then
                    If direct = -1 Then
                        Return 0
                    End If
                    direct = 1
                Else

                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            For i = 0 To Ps.Length - 1
                If pt1.Y - 1 >= Ps(i).Y Then
                    If direct = 1 Then
                        Return 0
                    End If
                    direct = -1
                ElseIf pt1.Y + 1 <= Ps(i).Y Then
                    If direct = -1 Then
                        Return 0
                    End If
                    direct = 1
                Else

                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                ' For example, for the line through (0,0) and (10,10), the point (5,9) has offset
                ' 4 and votes 1, while (5,7) has offset 2 and is ignored. If every point is
                ' ignored in this way, the result is 0.
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > 3 Then
                    If Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X) > 0 Then
                        If direct = -1 Then
                            Return 0
                        End If
                        direct = 1
                    Else
                        If direct = 1 Then
                            Return 0
                        End If
                        direct = -1
                    End If
                Else

                End If
            Next
        End If

        Return direct
    End Function
    ''' <summary>
    ''' 点到直线的位置
    ''' </summary>
    Private Function GetDirection(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt As CadLib.PointDouble, ByRef dist As Double) As Integer
        ' The point counts as on the line when GetPtToLine gives less than 1; dist is then zeroed
        ' and 2 returned. Otherwise dist keeps that distance for the caller's label.
        dist = ComponentMath.GetPtToLine(pt1, pt2, pt)
        If dist < 1 Then
            dist = 0
            Return 2
        End If
        Dim direct As Integer = 0
        ' A near-vertical line compares X and a near-horizontal one compares Y, each with a band
        ' of 1 in which the result stays 0. A slanted line uses the sign of the vertical offset,
        ' with an offset of exactly 0 counting as -1.
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            If pt1.X - 1 >= pt.X Then
                direct = -1
            ElseIf pt1.X + 1 <= pt.X Then
                direct = 1
            End If
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            If pt1.Y - 1 >= pt.Y Then
                If direct = 1 Then
                    Return 0
                End If
                direct = -1
            ElseIf pt1.Y + 1 <= pt.Y Then
                If direct = -1 Then
                    Return 0
                End If
                direct = 1
            End If
        Else
            If pt.Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (pt.X - pt1.X) > 0 Then
                direct = 1
            Else
                direct = -1
            End If

        End If
        Return direct
    End Function
    ''' <summary>
    ''' Runs the same two passes as the point-set GetDirection, but with a band of dd for both the
    ''' on-line test and the side votes. Points within 100 of the line therefore count as on it: for
    ''' example, points at X 50 and X 80 beside a vertical line at X 0 give 2.
    ''' </summary>
    Private Function GetBoardDirection(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Ps() As CadLib.PointDouble) As Integer
        Dim i As Integer = 0
        Dim dd As Integer = 100
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).X - pt1.X) < dd Then
                    Continue For
                Else
                    Exit For
                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y) < dd Then
                    Continue For
                Else
                    Exit For
                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) <= dd Then
                    Continue For
                Else
                    Exit For
                End If
            Next
        End If

        If i >= Ps.Length Then
            Return 2
        End If

        Dim direct As Integer = 0
        If Math.Abs(pt1.X - pt2.X) < 1 Then
            For i = 0 To Ps.Length - 1
                If pt1.X - dd >= Ps(i).X Then
                    If direct = 1 Then
                        Return 0
                    End If
                    direct = -1
                ElseIf pt1.X + dd <= Ps(i).X Then
                    If direct = -1 Then
                        Return 0
                    End If
                    direct = 1
                Else

                End If
            Next
        ElseIf Math.Abs(pt1.Y - pt2.Y) < 1 Then
            For i = 0 To Ps.Length - 1
                If pt1.Y - dd >= Ps(i).Y Then
                    If direct = 1 Then
                        Return 0
                    End If
                    direct = -1
                ElseIf pt1.Y + dd <= Ps(i).Y Then
                    If direct = -1 Then
                        Return 0
                    End If
                    direct = 1
                Else

                End If
            Next
        Else
            For i = 0 To Ps.Length - 1
                If Math.Abs(Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X)) > dd Then
                    If Ps(i).Y - pt1.Y - (pt1.Y - pt2.Y) / (pt1.X - pt2.X) * (Ps(i).X - pt1.X) > 0 Then
                        If direct = -1 Then
                            Return 0
                        End If
                        direct = 1
                    Else
                        If direct = 1 Then
                            Return 0
                        End If
                        direct = -1
                    End If
                Else

                End If
            Next
        End If
        Return direct
    End Function
    ''' <summary>
    ''' Compares each point's distance from Ori with Radius. Any point within 1 of the circle, or
    ''' points on both sides, give 0; all inside give -1 and all outside give 1, and an empty array
    ''' gives 0. For example, radius 5000 with points at 4000 and 4500 gives -1.
    ''' </summary>
    Private Function GetDirection(ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal ps() As CadLib.PointDouble) As Integer
        Dim direct As Integer = 0
        For i As Integer = 0 To ps.Length - 1
            If Math.Abs(Radius - ComponentMath.CalcDistance(ps(i), Ori)) < 1 Then
                Return 0
            End If
            If Radius > ComponentMath.CalcDistance(ps(i), Ori) Then
                If direct = 1 Then
                    Return 0
                End If
                direct = -1
            ElseIf Radius < ComponentMath.CalcDistance(ps(i), Ori) Then
                If direct = -1 Then
                    Return 0
                End If
                direct = 1
            End If
        Next
        If direct = 1 Then
            Return 1
        ElseIf direct = -1 Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Single-point circle test: a distance within 1 of Radius gives 2 with dist set to 0.
    ''' Otherwise dist is the distance from Ori, and the result is -1 inside or 1 outside.
    ''' </summary>
    Private Function GetDirection(ByVal Ori As CadLib.PointDouble, ByVal Radius As Double, ByVal pt As CadLib.PointDouble, ByRef dist As Double) As Integer
        Dim direct As Integer = 0
        dist = ComponentMath.CalcDistance(pt, Ori)
        If Math.Abs(Radius - dist) < 1 Then
            dist = 0
            direct = 2
        ElseIf Radius > dist Then
            direct = -1
            Return direct
        ElseIf Radius < dist Then
            direct = 1
            Return direct
        End If
        Return direct
    End Function
    ''' <summary>
    ''' Turns a graphic into sample points for the direction tests. A polyline gives its own points,
    ''' an arc gives its end points plus two points raised by the sagitta, and an ellipse gives the
    ''' corners of a square around its centre. Any other shape is read as a UnionBlock whose members
    ''' add points in the same way.
    ''' </summary>
    Private Sub GetObjPs(ByVal obj As CadLib.GraphicsBlock, ByRef ps() As CadLib.PointDouble)
        ps = Nothing
        If TypeOf obj Is CadLib.PolyLineBlock Then
            ReDim ps(CType(obj, CadLib.PolyLineBlock).ps.Length - 1)
            ' ps ends up referring to the polyline's own point array.
            ps = CType(obj, CadLib.PolyLineBlock).ps
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim tempps(1) As CadLib.PointDouble
            obj.GetBegEndPoint(tempps(0), tempps(1))
            ReDim ps(3)
            ps(0) = tempps(0)
            ps(1) = tempps(1)
            ' The sagitta comes from half chord h and radius R as R - Sqrt(R*R - h*h). With R 5000
            ' and a chord of 8000, h is 4000 and the root is 3000, so each end point is shifted by
            ' 2000.
            Dim length As Double = ComponentMath.CalcDistance(ps(0), ps(1)) / 2
            length = Math.Sqrt(ComponentMath.GetRadiusByMbr(obj.DblMbr) * ComponentMath.GetRadiusByMbr(obj.DblMbr) - length * length)
            length = ComponentMath.GetRadiusByMbr(obj.DblMbr) - length
            Dim ang As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
            ' GetExtendPt moves each end point by the sagitta at the chord angle plus 90.
            ps(2) = ComponentMath.GetExtendPt(ps(0), ang, length)
            ps(3) = ComponentMath.GetExtendPt(ps(1), ang, length)
        ElseIf TypeOf obj Is CadLib.EllipseBlock Then

            ReDim ps(3)
            Dim cenpt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            ' The radius is held as Integer, so the corners fall on whole-number offsets from the
            ' centre.
            Dim radius As Integer = (ComponentMath.GetRadiusByMbr(obj.DblMbr))
            ps(0).X = cenpt.X - radius
            ps(0).Y = cenpt.Y + radius

            ps(1).X = cenpt.X - radius
            ps(1).Y = cenpt.Y - radius

            ps(2).X = cenpt.X + radius
            ps(2).Y = cenpt.Y - radius

            ps(3).X = cenpt.X + radius
            ps(3).Y = cenpt.Y + radius
        Else
            ' An empty union leaves ps as Nothing.
            If CType(obj, CadLib.UnionBlock).data.Count = 0 Then
                Exit Sub
            End If
            For i As Integer = 1 To CType(obj, CadLib.UnionBlock).data.Count
                ' Polyline members add only their first two points, growing ps by 2. Other members
                ' add their end points and two sagitta points, growing it by 4.
                If TypeOf CType(obj, CadLib.UnionBlock).data.Item(i) Is CadLib.PolyLineBlock Then
                    If ps Is Nothing Then
                        ReDim ps(1)
                        ps(0) = CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.PolyLineBlock).ps(0)
                        ps(1) = CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.PolyLineBlock).ps(1)
                    Else
                        ' ReDim Preserve grows the array by two, and the new points go into its
                        ' last two slots.
                        ReDim Preserve ps(ps.Length + 1)
                        ps(ps.Length - 2) = CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.PolyLineBlock).ps(0)
                        ps(ps.Length - 1) = CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.PolyLineBlock).ps(1)
                    End If
                Else
                    Dim tempps(1) As CadLib.PointDouble
                    GraphicsMathLib.ComponentMath.GetBegEndPt(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock), tempps(0), tempps(1))

                    If ps Is Nothing Then
                        ReDim ps(3)
                        ps(0) = tempps(0)
                        ps(1) = tempps(1)
                        Dim length As Double = ComponentMath.CalcDistance(ps(0), ps(1)) / 2
                        length = Math.Sqrt(ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock).DblMbr) * ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock).DblMbr) - length * length)
                        length = ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock).DblMbr) - length
                        Dim ang As Double = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90
                        ps(2) = ComponentMath.GetExtendPt(ps(0), ang, length)
                        ps(3) = ComponentMath.GetExtendPt(ps(1), ang, length)
                    Else
                        ReDim Preserve ps(ps.Length + 3)
                        ps(ps.Length - 4) = tempps(0)
                        ps(ps.Length - 3) = tempps(1)
                        Dim length As Double = ComponentMath.CalcDistance(ps(ps.Length - 4), ps(ps.Length - 3)) / 2
                        length = Math.Sqrt(ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock).DblMbr) * ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock).DblMbr) - length * length)
                        length = ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data.Item(i), CadLib.GraphicsBlock).DblMbr) - length
                        Dim ang As Double = ComponentMath.GetLineAngle(ps(ps.Length - 4), ps(ps.Length - 3)) + 90
                        ps(ps.Length - 2) = ComponentMath.GetExtendPt(ps(ps.Length - 4), ang, length)
                        ps(ps.Length - 1) = ComponentMath.GetExtendPt(ps(ps.Length - 3), ang, length)
                    End If

                End If
            Next
        End If
    End Sub


    ' 获取离坐标最左边或最右边的点
    Private Sub GetPsMostLeftRightPt(ByVal ps As CadLib.PointDouble(), ByVal verticalOrHorizontal As String, ByRef mostLeftPt As CadLib.PointDouble, ByRef mostRightPt As CadLib.PointDouble)
        ' Empty input leaves both outputs as the caller passed them.
        If ps Is Nothing OrElse ps.Length = 0 Then
            Exit Sub
        End If

        mostLeftPt = ps(0)
        mostRightPt = ps(0)
        For Each looppoint As CadLib.PointDouble In ps

            ' For 横向 the extremes are taken by X and for 纵向 by Y, and ties keep the earlier point.
            ' Any other value leaves both outputs at ps(0).
            If verticalOrHorizontal = "横向" Then
                If looppoint.X < mostLeftPt.X Then
                    mostLeftPt = looppoint
                End If

                If looppoint.X > mostRightPt.X Then
                    mostRightPt = looppoint
                End If
            ElseIf verticalOrHorizontal = "纵向" Then
                If looppoint.Y < mostLeftPt.Y Then
                    mostLeftPt = looppoint
                End If

                If looppoint.Y > mostRightPt.Y Then
                    mostRightPt = looppoint
                End If
            End If

        Next

    End Sub
End Class
