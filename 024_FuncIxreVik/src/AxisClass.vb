' Maps drawing blocks, single points, point pairs, rectangles and point arrays onto the grid lines
' of one or more axis-grid regions, returning position labels and, in most methods, a numeric
' ordering key. The regions are read from AxesArea, which the Init overloads hand to
' AxesObj.InitAxes; while it is Nothing, every query except GetWallAxesNum returns Nothing or an
' empty string. Each query turns its input into points (GetObjPs for blocks), picks a region whose
' GraphicsPath contains them, and asks AxesObj for labels from that region's UD and LR line sets
' and its Angle and Length arc sets. It then joins the labels and packs the region number and bay
' numbers into an integer through GetOrderId. When no region contains the input, several methods
' query a lone region anyway or, with several regions, choose the one whose nearest grid line is
' closest to the block's centre.
Imports System.Drawing
Imports CadLib
Imports GraphicsMathLib
Imports RevitLibIxreVik

''' <summary>
''' Holds the grid regions and the table object that answers label lookups; the query methods assign
''' no field and only read AxesArea and call AxesObj.
''' </summary>
Public NotInheritable Class AxisClass

    ''' <summary>
    ''' Every label lookup is delegated to this object, one line or arc set of one region per call,
    ''' and Init passes it the Revit document together with AxesArea.
    ''' </summary>
    Dim AxesObj As New AxesTableClass

    ''' <summary>
    ''' 自动定位后的轴网数组
    ''' </summary>
    Public AxesArea() As AxesArea = Nothing

    Private CadObj As CadLib.CadCore


    ''' <summary>
    ''' Passes the document and AxesArea to AxesObj.InitAxes; the query methods then loop over the
    ''' elements of AxesArea, using each element's path, UD, LR, Angle and Length members.
    ''' </summary>
    Public Sub Init(doc As Autodesk.Revit.DB.Document)

        AxesObj.InitAxes(doc, AxesArea)
    End Sub

    ''' <summary>
    ''' Same as the other Init, but also forwards a string-keyed dictionary of graphics blocks and a
    ''' Boolean flag to InitAxes unchanged.
    ''' </summary>
    Public Sub Init(doc As Autodesk.Revit.DB.Document, dicObj As Dictionary(Of String, GraphicsBlock), b As Boolean)
        AxesObj.InitAxes(doc, dicObj, AxesArea, b)
    End Sub

    ''' <summary>
    ''' 判断是否相交
    ''' </summary>
    Private Function IsIntAxes(Path As Drawing2D.GraphicsPath, ps() As PointDouble) As Boolean
        ' Decides whether a point set touches a region by GraphicsPath.IsVisible tests and returns
        ' True at the first hit. A Nothing path or array gives False, and an empty array skips
        ' both loops and also gives False.
        If IsNothing(Path) Or IsNothing(ps) Then
            Return False
        End If

        '先判断点是否在区域内
        Dim ptF As New PointF
        ' Each point is probed twice, shifted by (+1,+1) and by (-1,-1), so a point lying exactly
        ' on the region outline is also tested on both diagonal sides of it; e.g. (100,50) is
        ' tested as (101,51) and then as (99,49).
        For i = 0 To ps.Length - 1
            ptF.X = CSng(ps(i).X) + 1
            ptF.Y = CSng(ps(i).Y) + 1
            If Path.IsVisible(ptF) Then
                Return True
            End If
            ptF.X = CSng(ps(i).X) - 1
            ptF.Y = CSng(ps(i).Y) - 1
            If Path.IsVisible(ptF) Then
                Return True
            End If
        Next

        '判断中点是否在区域内
        Dim PtMid As New PointF
        ' Points are paired as (0,1), (2,3) and so on, not as every consecutive segment; with an
        ' odd count the last point gets no midpoint test. For the circle square built by GetObjPs,
        ' these pairs give the midpoints of its left and right edges.
        For i = 0 To ps.Length - 2 Step 2
            ' The coordinate sum is converted to Single before halving; e.g. (0,0) and (10,4) give
            ' the midpoint (5,2).
            PtMid.X = CSng(ps(i).X + ps(i + 1).X) / 2
            PtMid.Y = CSng(ps(i).Y + ps(i + 1).Y) / 2
            If Path.IsVisible(PtMid) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Single-point form of the containment test: the point is probed only at the (+1,+1) and
    ''' (-1,-1) offsets, with no midpoint step, and a Nothing path gives False.
    ''' </summary>
    Private Function IsIntAxes(Path As Drawing2D.GraphicsPath, pt As PointDouble) As Boolean
        If IsNothing(Path) Then
            Return False
        End If

        If Path.IsVisible(New PointF(pt.X + 1, pt.Y + 1)) Then
            Return True
        ElseIf Path.IsVisible(New PointF(pt.X - 1, pt.Y - 1)) Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' 获取对象与轴网相交的区域编号
    ''' </summary>
    ''' <param name="Obj">对象</param>
    ''' <param name="OrderId">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetAxesNum(Obj As GraphicsBlock, ByRef OrderId As Integer) As String

        ' OrderId is reset first so that every early exit below leaves it at 0; only a successful
        ' region match assigns a real key.
        OrderId = 0

        '获取对象的点
        Dim ps() As PointDouble = Nothing
        ' GetObjPs fills ps according to the block type; for a Nothing block ps stays Nothing and
        ' the checks below return Nothing.
        GetObjPs(Obj, ps)

        Dim StrAxes As String = Nothing

        ' StrAxes is still Nothing here, so this method returns Nothing rather than "" when no
        ' regions are loaded or the block yields no points.
        If IsNothing(AxesArea) Then
            Return StrAxes
        End If

        If ps Is Nothing OrElse ps.Length = 0 Then
            Return StrAxes
        End If

        Dim SaveOrder1 As Integer = 0
        Dim SaveOrder2 As Integer = 0

        '判断轴网是否相交
        For i = 0 To AxesArea.Length - 1
            '如果此块没有相交，跳过此轴网区域
            If Not IsIntAxes(AxesArea(i).path, ps) Then
                Continue For
            End If

            ' For the first region that contains the block, each of the four label queries may
            ' append one label followed by the separator ×; e.g. labels 3 and B give "3×B×", which
            ' is trimmed to "3×B" on return.
            Dim LIS1 As String = ""
            Dim sbh As String = ""
            '获取纬线相交的轴网编号
            Dim OrderUD As String = ""
            ' The UD line set and the Angle arc set report their ordering text into sbh, and the
            ' LR line set and the Length arc set into OrderLR, so both sets of one direction share
            ' a variable.
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            Dim OrderLR As String = ""
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            ' StrAxes persists across iterations and is still Nothing only when no region has
            ' produced a label, so a containing region without labels sends the loop on to the
            ' next region instead of returning.
            If StrAxes Is Nothing Then
                Continue For
            End If

            ' Region index i is numbered i + 1 in the key, so even the first region contributes
            ' 100000000; sbh fills GetOrderId's LR slot and OrderLR its UD slot.
            OrderId = GetOrderId(i + 1, sbh, OrderLR)
            ' Substring removes the trailing ×; at least one label plus its separator is present
            ' here, so the length is 2 or more.
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        ' Reached only when no region both contains the block and yields a label. With exactly one
        ' region its labels are taken without the containment test, so a block lying just outside
        ' the single grid still gets a position.
        If AxesArea.Length = 1 Then

            Dim LIS1 As String = ""
            Dim sbh As String = ""
            '获取纬线相交的轴网编号
            Dim OrderUD As String = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            Dim OrderLR As String = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            ' Returns "" here instead of Nothing when even the lone region gives no label.
            If StrAxes Is Nothing Then
                Return ""
            End If

            ' Region number 1 is used because the only region is index 0.
            OrderId = GetOrderId(1, sbh, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            ' With several regions the choice is by proximity: the distance from the block's
            ' reference point to the nearest grid line that AxesObj reports in an AxesLineType,
            ' kept as the running minimum DisMin.
            Dim DisMin As Double = Double.MaxValue
            ' The reference point is derived from the block's bounding rectangle by
            ' GetOriginPtByMbr.
            Dim PtObj As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(Obj.DblMbr)

            Dim IsInt As Boolean = False
            For i = 0 To AxesArea.Length - 1
                ' StrAxes1 holds only the labels of the region being scanned.
                Dim StrAxes1 As String = ""
                Dim LIS1 As String = ""
                Dim sbh As String = ""
                Dim LrUD As String = ""

                ' The AxesLineType receives the matched line's label in AxesNum and its end points
                ' in pt1 and pt2; an empty AxesNum means no line was matched and no distance is
                ' measured.
                Dim lt As New AxesLineType
                '获取纬线相交的轴网编号
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh, lt)
                If lt.AxesNum <> "" Then
                    ' A region wins only with a strictly smaller distance, so ties keep the
                    ' earlier region. E.g. nearest lines at 300, 120 and 150 for regions 1, 2 and
                    ' 3: region 1 is taken first, region 2 replaces it, and region 3 does not.
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取经线相交的轴网编号
                lt = New AxesLineType
                ' A fresh AxesLineType keeps the UD match from being measured a second time if the
                ' LR query finds no line.
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, LrUD, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, LrUD)
                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                ' IsInt is reset so that only a region that lowered DisMin in this iteration
                ' overwrites StrAxes and OrderId; the last region to do so determines the result.
                If IsInt Then
                    IsInt = False
                    ' StrAxes1 is declared inside the loop, so the copied text holds only this
                    ' region's labels, without the trailing ×.
                    StrAxes = StrAxes1.Substring(0, StrAxes1.Length - 1)
                    OrderId = GetOrderId(i + 1, sbh, LrUD)
                End If

            Next

            ' Nothing when no region reported a nearest line.
            Return StrAxes

        End If


    End Function

    ''' <summary>
    ''' 获取对象与轴网相交的区域编号
    ''' </summary>
    ''' <param name="pt">对象</param>
    ''' <param name="OrderId">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetAxesNum(pt As PointDouble, ByRef OrderId As Integer) As String
        ' Point form: labels are separated by commas, wrapped in brackets, and the LR set is
        ' queried before UD, so a result looks like "[B,3]"; OrderId stays 0 on every path that
        ' returns Nothing or "".
        OrderId = 0
        Dim StrAxes As String = Nothing

        If IsNothing(AxesArea) Then
            Return StrAxes
        End If

        '判断轴网是否相交
        For i = 0 To AxesArea.Length - 1
            '如果此块没有相交，跳过此轴网区域
            If Not IsIntAxes(AxesArea(i).path, pt) Then
                Continue For
            End If

            Dim LIS1 As String = ""
            Dim OrderUD As String = ""
            Dim OrderLR As String = ""

            '获取纬线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(i).LR, pt, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If
            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(i).UD, pt, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If
            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(i).Angle, pt, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetArcAxesNum(AxesArea(i).Length, pt, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Continue For
            End If

            ' OrderUD goes into GetOrderId's LR slot and OrderLR into its UD slot, so the UD text
            ' receives the more heavily weighted digits.
            OrderId = GetOrderId(i + 1, OrderUD, OrderLR)
            Return "[" & StrAxes.Substring(0, StrAxes.Length - 1) & "]"
        Next

        ' Reached only when no containing region gave labels; a lone region is queried anyway,
        ' while with several regions the method gives up and returns Nothing.
        If AxesArea.Length = 1 Then
            Dim LIS1 As String = ""
            Dim sbh As String = ""
            Dim sL As String = ""
            '获取纬线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).LR, pt, LIS1, sL)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If
            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).UD, pt, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If
            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, pt, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetArcAxesNum(AxesArea(0).Length, pt, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & ","
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Return ""
            End If

            ' sbh, filled by the UD and arc queries, fills the LR slot of the key, and sL from the
            ' LR query fills the UD slot.
            OrderId = GetOrderId(1, sbh, sL)

            Return "[" & StrAxes.Substring(0, StrAxes.Length - 1) & "]"

        Else
            Return StrAxes
        End If

    End Function

    ''' <summary>
    ''' 获取对象与轴网相交的区域编号
    ''' </summary>
    ''' <param name="pt1">对象</param>
    ''' <param name="pt2">对象</param>
    ''' <param name="OrderId">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetAxesNum(pt1 As PointDouble, pt2 As PointDouble, ByRef OrderId As Integer) As String
        ' Two-point form: both points are labelled within the first region that contains pt1,
        ' giving "[labels of pt1][labels of pt2]". pt2 is not tested for containment, and only the
        ' straight LR and UD sets are queried, with no arcs.
        Dim StrROOM As String = Nothing
        Dim StrAxes As String = Nothing
        Dim StrAxes1 As String = Nothing
        Dim StrAxes2 As String = Nothing

        OrderId = 0

        If IsNothing(AxesArea) Then
            Return StrAxes
        End If

        '判断轴网是否相交
        For i = 0 To AxesArea.Length - 1
            Dim LIS1 As String = ""
            Dim OrderUD As String = ""
            Dim OrderLR As String = ""
            '如果此块没有相交，跳过此轴网区域
            If Not IsIntAxes(AxesArea(i).path, pt1) Then
                Continue For
            End If
            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(i).LR, pt1, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes1 = StrAxes1 & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetAxesNum(AxesArea(i).UD, pt1, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes1 = StrAxes1 & LIS1 & ","
                LIS1 = ""
            End If

            ' If pt1 has no labels in its region, the loop ends instead of trying another region,
            ' and Nothing is returned.
            If StrAxes1 Is Nothing Then
                Exit For
            End If
            StrAxes1 = "[" & StrAxes1.Substring(0, StrAxes1.Length - 1) & "]"

            AxesObj.GetAxesNum(AxesArea(i).LR, pt2, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes2 = StrAxes2 & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetAxesNum(AxesArea(i).UD, pt2, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes2 = StrAxes2 & LIS1 & ","
                LIS1 = ""
            End If

            ' The same happens when pt2 has no labels: the partial strings are cleared and Nothing
            ' is returned, since StrAxes was never assigned.
            If StrAxes2 Is Nothing Then
                StrAxes1 = ""
                StrAxes2 = ""
                Exit For
            End If
            StrAxes2 = "[" & StrAxes2.Substring(0, StrAxes2.Length - 1) & "]"

            StrAxes = StrAxes1 & StrAxes2

            ' The key uses region number 1 whichever region index matched.
            OrderId = GetOrderId(1, OrderUD, OrderLR)
            Return StrAxes
        Next

        Return StrAxes
    End Function

    ''' <summary>
    ''' 获取对象与轴网相交的区域编号
    ''' </summary>
    ''' <param name="mbr">对象</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetAxesNum(mbr As MBRDoubleVar) As String

        ' Rectangle form: labels the four corners within the first region that contains the
        ' lower-left corner and joins them as "[c1];[c2];[c3];[c4]", each group holding
        ' comma-separated labels. No ordering key is produced, and Nothing is passed for each
        ' ordering output.
        Dim StrROOM As String = Nothing
        Dim StrAxes As String = Nothing
        Dim StrAxes1 As String = Nothing
        Dim StrAxes2 As String = Nothing
        Dim StrAxes3 As String = Nothing
        Dim StrAxes4 As String = Nothing

        If IsNothing(AxesArea) Then
            Return StrAxes
        End If

        ' Corners run counter-clockwise from the lower left; e.g. XMin 0, YMin 0, XMax 10 and YMax
        ' 5 give (0,0), (10,0), (10,5) and (0,5).
        Dim pt1 As New PointDouble(mbr.XMin, mbr.YMin)
        Dim pt2 As New PointDouble(mbr.XMax, mbr.YMin)
        Dim pt3 As New PointDouble(mbr.XMax, mbr.YMax)
        Dim pt4 As New PointDouble(mbr.XMin, mbr.YMax)

        '判断轴网是否相交
        For i = 0 To AxesArea.Length - 1
            Dim LIS1 As String = ""
            '如果此块没有相交，跳过此轴网区域
            If Not IsIntAxes(AxesArea(i).path, pt1) Then
                Continue For
            End If
            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(i).LR, pt1, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes1 = StrAxes1 & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetAxesNum(AxesArea(i).UD, pt1, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes1 = StrAxes1 & LIS1 & ","
                LIS1 = ""
            End If

            ' Any corner without labels ends the search and Nothing is returned, so a partial
            ' result covering only some corners is never produced.
            If StrAxes1 Is Nothing Then
                Exit For
            End If
            StrAxes1 = "[" & StrAxes1.Substring(0, StrAxes1.Length - 1) & "]"
            AxesObj.GetAxesNum(AxesArea(i).LR, pt2, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes2 = StrAxes2 & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetAxesNum(AxesArea(i).UD, pt2, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes2 = StrAxes2 & LIS1 & ","
                LIS1 = ""
            End If

            If StrAxes2 Is Nothing Then
                StrAxes1 = ""
                StrAxes2 = ""
                Exit For
            End If
            StrAxes2 = "[" & StrAxes2.Substring(0, StrAxes2.Length - 1) & "]"

            AxesObj.GetAxesNum(AxesArea(i).LR, pt3, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes3 = StrAxes3 & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetAxesNum(AxesArea(i).UD, pt3, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes3 = StrAxes3 & LIS1 & ","
                LIS1 = ""
            End If

            If StrAxes3 Is Nothing Then
                StrAxes1 = ""
                StrAxes2 = ""
                StrAxes3 = ""
                Exit For
            End If
            StrAxes3 = "[" & StrAxes3.Substring(0, StrAxes3.Length - 1) & "]"

            AxesObj.GetAxesNum(AxesArea(i).LR, pt4, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes4 = StrAxes4 & LIS1 & ","
                LIS1 = ""
            End If

            AxesObj.GetAxesNum(AxesArea(i).UD, pt4, LIS1, Nothing)

            If LIS1 <> "" Then
                StrAxes4 = StrAxes4 & LIS1 & ","
                LIS1 = ""
            End If

            If StrAxes4 Is Nothing Then
                StrAxes1 = ""
                StrAxes2 = ""
                StrAxes4 = ""
                StrAxes4 = ""
                Exit For
            End If
            StrAxes4 = "[" & StrAxes4.Substring(0, StrAxes4.Length - 1) & "]"

            ' Semicolons separate the four corner groups, while commas separate labels within a
            ' group.
            StrAxes = StrAxes1 & ";" & StrAxes2 & ";" & StrAxes3 & ";" & StrAxes4

            Return StrAxes
        Next

        Return StrAxes

    End Function

    ''' <summary>
    ''' 获取对象与轴网相交的区域编号
    ''' </summary>
    ''' <param name="Ps">对象</param>
    ''' <param name="OrderId">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetAxesNum(Ps() As PointDouble, ByRef OrderId As Integer) As String

        ' Point-array form built on the Rebar lookups: same first-containing-region rule, ×
        ' separator and single-region fallback as the block form, but with no nearest-line ranking
        ' when there are several regions.
        OrderId = 0

        Dim StrAxes As String = Nothing

        If IsNothing(AxesArea) Then
            Return StrAxes
        End If

        If Ps Is Nothing OrElse Ps.Length = 0 Then
            Return StrAxes
        End If

        '判断轴网是否相交
        For i = 0 To AxesArea.Length - 1
            '如果此块没有相交，跳过此轴网区域
            If Not IsIntAxes(AxesArea(i).path, Ps) Then
                Continue For
            End If

            Dim LIS1 As String = ""
            Dim OrderUD As String = ""
            Dim OrderLR As String = ""

            '获取纬线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(i).UD, "纵向", Ps, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(i).LR, "横向", Ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(i).Angle, "纵向", Ps, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(i).Length, Ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Continue For
            End If

            ' OrderUD fills the LR slot of the key and OrderLR the UD slot.
            OrderId = GetOrderId(i + 1, OrderUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        '如果只有1个轴网区域，直接输出
        If AxesArea.Length = 1 Then
            Dim LIS1 As String = ""
            Dim OrderUD As String = ""
            Dim OrderLR As String = ""

            '获取纬线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(0).UD, "纵向", Ps, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(0).LR, "横向", Ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(0).Angle, "纵向", Ps, LIS1, OrderUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(0).Length, Ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Return ""
            End If

            OrderId = GetOrderId(1, OrderUD, OrderLR)

            Return StrAxes.Substring(0, StrAxes.Length - 1)

        Else
            ' With several regions and no containing match, the result is Nothing.
            Return StrAxes
        End If

    End Function

    ''' <summary>
    ''' 获取对象与轴网相交的区域编号
    ''' </summary>
    ''' <param name="Obj">对象</param>
    ''' <param name="OrderId">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetAxesBoardNum(Obj As GraphicsBlock, ByRef OrderId As Integer) As String

        ' Board form of the block lookup: the same flow as GetAxesNum for a block, except that the
        ' region loop and single-region branch query straight sets through
        ' AxesObj.GetAxesBoardNum; the multi-region ranking below still uses GetAxesNum with an
        ' AxesLineType.
        OrderId = 0

        '获取对象的点
        Dim ps() As PointDouble = Nothing
        GetObjPs(Obj, ps)

        Dim StrAxes As String = Nothing

        If IsNothing(AxesArea) Then
            Return StrAxes
        End If

        If ps Is Nothing OrElse ps.Length = 0 Then
            Return StrAxes
        End If

        Dim SaveOrder1 As Integer = 0
        Dim SaveOrder2 As Integer = 0

        '判断轴网是否相交
        For i = 0 To AxesArea.Length - 1
            '如果此块没有相交，跳过此轴网区域
            If Not IsIntAxes(AxesArea(i).path, ps) Then
                Continue For
            End If

            Dim LIS1 As String = ""
            Dim sbh As String = ""
            '获取纬线相交的轴网编号
            Dim OrderUD As String = ""
            AxesObj.GetAxesBoardNum(AxesArea(i).UD, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            Dim OrderLR As String = ""
            AxesObj.GetAxesBoardNum(AxesArea(i).LR, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Continue For
            End If

            ' sbh comes from the UD and Angle queries and OrderLR from the LR and Length queries.
            OrderId = GetOrderId(i + 1, sbh, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        If AxesArea.Length = 1 Then

            Dim LIS1 As String = ""
            Dim sbh As String = ""
            '获取纬线相交的轴网编号
            Dim OrderUD As String = ""
            AxesObj.GetAxesBoardNum(AxesArea(0).UD, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            Dim OrderLR As String = ""
            AxesObj.GetAxesBoardNum(AxesArea(0).LR, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Return ""
            End If

            OrderId = GetOrderId(1, sbh, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            ' Proximity ranking as in GetAxesNum for a block, measured from the point given by
            ' GetOriginPtByMbr.
            Dim DisMin As Double = Double.MaxValue
            Dim PtObj As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(Obj.DblMbr)

            ' StrAxes1 is declared once outside the loop, so when a later region wins, the text
            ' copied into StrAxes also holds the line labels of every region scanned before it.
            Dim StrAxes1 As String = ""
            Dim IsInt As Boolean = False
            For i = 0 To AxesArea.Length - 1
                Dim LIS1 As String = ""
                Dim sbh As String = ""
                Dim LrUD As String = ""

                Dim lt As New AxesLineType
                '获取纬线相交的轴网编号
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取经线相交的轴网编号
                lt = New AxesLineType
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, LrUD, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
                ' Arc labels are appended to StrAxes, not StrAxes1, so the assignment below
                ' overwrites them whenever this region or a later one wins.
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, LrUD)
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                If IsInt Then
                    IsInt = False
                    StrAxes = StrAxes1.Substring(0, StrAxes1.Length - 1)
                    OrderId = GetOrderId(i + 1, sbh, LrUD)
                End If

            Next

            ' Holds the winning text, or, with no winner, the arc labels appended in the loop with
            ' their trailing ×, or Nothing.
            Return StrAxes

        End If
    End Function

    ''' <summary>
    ''' Packs the region number and bay numbers into one sortable integer: Axesid × 100000000, the
    ''' LR text at × 1000000 for its first number and × 10000 for its second, and the UD text at ×
    ''' 100 and × 1. E.g. GetOrderId(2, "3-4", "5") = 200000000 + 3040000 + 500 = 203040500.
    ''' </summary>
    Private Function GetOrderId(Axesid As Integer, LR As String, UD As String) As Integer
        ' With integer overflow checks on, an Axesid of 22 or more exceeds Integer.MaxValue and VB
        ' raises an OverflowException.
        Dim SaveOrder0 As Integer = Axesid * 100000000
        Dim SaveOrder1 As Integer = 0
        Dim SaveOrder2 As Integer = 0
        ' An empty or Nothing text adds 0, so a missing direction sorts before any numbered one.
        If UD Is Nothing OrElse UD = "" Then
            SaveOrder2 = 0
        Else
            ' Text such as "1-2", meaning between two grid lines, is split at the first hyphen,
            ' and each side must convert with CInt; a letter label or a second hyphen raises
            ' InvalidCastException. A single number n counts as n-0, e.g. "5" gives 500.
            If UD.Contains("-") Then
                '1-2量轴线之间
                Dim M1 As Integer = CInt(UD.Substring(0, UD.IndexOf("-"c)))
                Dim M2 As Integer = CInt(UD.Substring(UD.IndexOf("-"c) + 1, UD.Length - UD.IndexOf("-"c) - 1))

                ' The second number occupies the last two digits, so keys stay distinct only while
                ' it is below 100.
                SaveOrder2 = M1 * 100 + M2
            Else
                SaveOrder2 = CInt(UD) * 100
            End If
        End If

        If LR Is Nothing OrElse LR = "" Then
            SaveOrder1 = 0
        Else
            If LR.Contains("-") Then
                '1-2量轴线之间
                Dim M1 As Integer = CInt(LR.Substring(0, LR.IndexOf("-"c)))
                Dim M2 As Integer = CInt(LR.Substring(LR.IndexOf("-"c) + 1, LR.Length - LR.IndexOf("-"c) - 1))
                ' The two numbers take two digits each above the UD part, e.g. "3-4" gives
                ' 3040000, and they stay distinct only while each is below 100.
                SaveOrder1 = M1 * 1000000 + M2 * 10000
            Else
                SaveOrder1 = CInt(LR) * 1000000
            End If
        End If

        Return SaveOrder0 + SaveOrder1 + SaveOrder2
    End Function

    ''' <summary>
    ''' 获取墙与轴网相交的区域编号
    ''' </summary>
    ''' <param name="obj">对象</param>
    ''' <param name="Orderid">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetWallAxesNum(obj As GraphicsBlock, ByRef Orderid As Integer) As String
        ' Wall lookup: queries every region with no containment test, through the LineArea lookups
        ' that take the whole block, and returns the labels of the first region that yields any.
        ' AxesArea is read without a Nothing check, so it must be set first. When nothing is found
        ' the result is "" and Orderid keeps the caller's value.
        Dim StrAxes As String = ""
        For i = 0 To AxesArea.Length - 1
            Dim LIS1 As String = ""
            Dim sbh As String = ""
            Dim LrUD As String = ""
            ' The UD and Angle queries report into LrUD and the LR and Length queries into sbh,
            ' and GetOrderId receives them in that order.
            AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            ' Earlier regions added no labels, or the method would have returned, so the returned
            ' labels all come from region i.
            If StrAxes Is Nothing OrElse StrAxes = "" Then
                Continue For
            End If
            Orderid = GetOrderId(i + 1, LrUD, sbh)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        Return StrAxes

    End Function

    ''' <summary>
    ''' 获取墙与柱子中心点相交的区域编号
    ''' </summary>
    ''' <param name="obj">柱子</param>
    ''' <param name="OrderId">轴网区域排序号</param>
    ''' <returns>获取对象相交的轴网区域字符串</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetPoleAxesNum(obj As GraphicsBlock, ByRef OrderId As Integer) As String
        ' Column lookup: the first region that contains at least one block point is queried
        ' through GetSamllAreaAxesNum and GetSmallAreaArcAxesNum, and its labels are joined by ×.
        ' Returns "" when no regions are loaded, the block gives no points, or no containing
        ' region yields a label.
        Dim StrAxes As String = ""

        If IsNothing(AxesArea) Then
            Return ""
        End If

        Dim ps() As PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then
            Return ""
        End If

        For i = 0 To AxesArea.Length - 1
            ' When the inner loop ends without Exit For, its counter equals ps.Length, which is
            ' how the check below detects that no point lay in the region; an empty ps leaves ii
            ' at 0, equal to Length, so that region is skipped too.
            Dim ii As Integer = 0
            For ii = 0 To ps.Length - 1
                ' Unlike IsIntAxes, the raw points are tested after PointDblToPoint, with no ±1
                ' offsets and no midpoints.
                If AxesArea(i).path.IsVisible(GraphicsMathLib.ComponentMath.PointDblToPoint(ps(ii))) = True Then
                    Exit For
                End If
            Next


            If ii >= ps.Length Then
                Continue For
            End If
            Dim LIS1 As String = ""

            Dim LrUD As String = ""
            Dim sbh As String = ""
            AxesObj.GetSamllAreaAxesNum(AxesArea(i).UD, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetSamllAreaAxesNum(AxesArea(i).LR, obj, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            AxesObj.GetSmallAreaArcAxesNum(AxesArea(i).Angle, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetSmallAreaArcAxesNum(AxesArea(i).Length, obj, LIS1, sbh)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If


            ' A containing region without labels does not end the search; the next region is
            ' tried.
            If StrAxes Is Nothing OrElse StrAxes = "" Then
                Continue For
            End If

            ' Region i + 1, with LrUD in the LR slot and sbh in the UD slot.
            OrderId = GetOrderId(i + 1, LrUD, sbh)

            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        Return ""
    End Function

    ''' <summary>
    ''' 获取梁的位置编号
    ''' </summary>
    ''' <param name="obj">对象</param>
    ''' <param name="Orderid">轴网区域排序号</param>
    ''' <returns>返回梁的位置编号</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetGirderAxesNum1(obj As GraphicsBlock, ByRef Orderid As Integer) As String
        ' Beam lookup in three stages: the first region that contains any block point decides,
        ' using the LineArea lookups; if no region contains a point, a lone region is queried with
        ' the point-based lookups; with several regions, the region whose nearest grid line is
        ' closest to the block's centre wins.
        Dim StrAxes As String = ""

        If IsNothing(AxesArea) Then
            Return ""
        End If

        Dim ps() As PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then
            Return ""
        End If

        For i = 0 To AxesArea.Length - 1
            Dim ii As Integer = 0
            For ii = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(GraphicsMathLib.ComponentMath.PointDblToPoint(ps(ii))) = True Then
                    Exit For
                End If
            Next

            If ii >= ps.Length Then
                Continue For
            End If
            Dim LIS1 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Continue For
            End If

            ' The first containing region settles the result: if it yields no labels, the method
            ' returns "" at once rather than trying later regions.
            If StrAxes = "" Then
                Return ""
            End If

            ' LrUD from the UD and Angle queries fills the LR slot of the key, and OrderLR the UD
            ' slot.
            Orderid = GetOrderId(i + 1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        '如果只有1个轴网区域，直接输出
        If AxesArea.Length = 1 Then
            Dim LIS11 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            '获取纬线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            If StrAxes Is Nothing Then
                Return ""
            End If

            If StrAxes = "" Then
                Return ""
            End If

            Orderid = GetOrderId(1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            Dim DisMin As Double = Double.MaxValue
            Dim PtObj As New PointDouble
            ' The reference point is the centre of the block's bounding rectangle; e.g. XMin 0,
            ' XMax 400, YMin 100 and YMax 300 give (200,200).
            PtObj.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
            PtObj.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2

            ' StrAxes1 is shared by all iterations, so a winning region's text also includes the
            ' line labels of the regions scanned before it.
            Dim StrAxes1 As String = ""
            Dim IsInt As Boolean = False
            For i = 0 To AxesArea.Length - 1
                Dim LIS1 As String = ""
                Dim sbh As String = ""
                Dim LrUD As String = ""

                Dim lt As New AxesLineType
                '获取纬线相交的轴网编号
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取经线相交的轴网编号
                lt = New AxesLineType
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, LrUD, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
                ' Arc labels go to StrAxes and are overwritten whenever this region or a later one
                ' wins at the assignment below.
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, LrUD)
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                ' Only a region that lowered DisMin in this iteration replaces the result; ties
                ' keep the earlier region.
                If IsInt Then
                    IsInt = False
                    StrAxes = StrAxes1.Substring(0, StrAxes1.Length - 1)
                    Orderid = GetOrderId(i + 1, sbh, LrUD)
                End If

            Next

            ' Holds the last winning region's text, or, with no winner, the arc labels appended in
            ' the loop with their trailing ×, or "".
            Return StrAxes

        End If

    End Function

    ''' <summary>
    ''' 获取柱相交的轴网位置编号
    ''' </summary>
    ''' <param name="obj">对象</param>
    ''' <param name="Orderid">轴网区域排序号</param>
    ''' <returns>返回柱的位置编号</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetGirderAxesNum(obj As GraphicsBlock, ByRef Orderid As Integer) As String

        ' Same three-stage flow as GetGirderAxesNum1: the first containing region, then a
        ' single-region fallback, then ranking by nearest grid line.
        Dim PtObj As New PointDouble
        PtObj = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)

        Dim StrAxes As String = ""
        If IsNothing(AxesArea) Then
            Return ""
        End If

        Dim ps() As PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then
            Return ""
        End If

        For i = 0 To AxesArea.Length - 1
            Dim ii As Integer = 0
            For ii = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(GraphicsMathLib.ComponentMath.PointDblToPoint(ps(ii))) = True Then
                    Exit For
                End If
            Next

            ' No point of the block lies inside this region, so it is skipped.
            If ii >= ps.Length Then
                Continue For
            End If
            Dim LIS1 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Continue For
            End If

            ' As in GetGirderAxesNum1, a containing region without labels ends the method with "".
            If StrAxes = "" Then
                Return ""
            End If

            Orderid = GetOrderId(i + 1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        '如果只有1个轴网区域，直接输出
        If AxesArea.Length = 1 Then
            Dim LIS11 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            '获取纬线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            If StrAxes Is Nothing Then
                Return ""
            End If

            If StrAxes = "" Then
                Return ""
            End If

            Orderid = GetOrderId(1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            Dim DisMin As Double = Double.MaxValue
            Dim PtObj1 As New PointDouble
            ' The ranking measures from the centre of the bounding rectangle, e.g. XMin 0 and XMax
            ' 600 give X = 300.
            PtObj1.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
            PtObj1.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2

            Dim StrAxes1 As String = ""
            Dim IsInt As Boolean = False
            For i = 0 To AxesArea.Length - 1
                Dim LIS1 As String = ""
                Dim sbh As String = ""
                Dim LrUD As String = ""

                Dim lt As New AxesLineType
                '获取纬线相交的轴网编号
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj1)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取经线相交的轴网编号
                lt = New AxesLineType
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, LrUD, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj1)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
                ' Arc labels go to StrAxes, not StrAxes1, and are replaced whenever this region or
                ' a later one wins.
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, LrUD)
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                If IsInt Then
                    IsInt = False
                    StrAxes = StrAxes1.Substring(0, StrAxes1.Length - 1)
                    Orderid = GetOrderId(i + 1, sbh, LrUD)
                End If

            Next

            ' Holds the last winning region's text, or the arc labels appended with their trailing
            ' ×, or "".
            Return StrAxes

        End If

    End Function

    ''' <summary>
    ''' 获取梁与轴网的点相交的区域编号
    ''' </summary>
    ''' <param name="Ps">对象</param>
    ''' <param name="Orderid">轴网区域排序号</param>
    ''' <returns>返回梁的位置编号</returns>
    ''' <remarks>区域编号以最符合的面积，1-4区为底层，5-8区为中层，8区以上为高层</remarks>
    Public Function GetGirderAxesNum(Ps() As PointDouble, ByRef Orderid As Integer) As String
        ' Point-array beam lookup through the Rebar queries: the first region that contains a
        ' point decides, a lone region serves as the fallback, and with several regions and none
        ' containing a point the result is "".
        Dim StrAxes As String = ""

        If IsNothing(AxesArea) Then
            Return ""
        End If

        If Ps Is Nothing Then
            Return ""
        End If

        For i = 0 To AxesArea.Length - 1
            Dim ii As Integer = 0
            ' Containment uses the raw points converted by PointDblToPoint; ii ends at Ps.Length
            ' when none is inside, and an empty array skips every region.
            For ii = 0 To Ps.Length - 1
                If AxesArea(i).path.IsVisible(GraphicsMathLib.ComponentMath.PointDblToPoint(Ps(ii))) = True Then
                    Exit For
                End If
            Next

            If ii >= Ps.Length Then
                Continue For
            End If

            Dim LIS1 As String = ""
            Dim LrUD As String = ""
            Dim OrderLR As String = ""

            '获取纬线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(i).UD, "纵向", Ps, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(i).LR, "横向", Ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(i).Angle, "纵向", Ps, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(i).Length, Ps, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            If StrAxes Is Nothing Then
                Continue For
            End If

            ' A containing region without labels ends the method with "" rather than moving on.
            If StrAxes = "" Then
                Return ""
            End If

            Orderid = GetOrderId(i + 1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        '如果只有1个轴网区域，直接输出
        If AxesArea.Length = 1 Then
            Dim LIS11 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            '获取纬线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(0).UD, "纵向", Ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNumRebar(AxesArea(0).LR, "横向", Ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(0).Angle, "纵向", Ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNumRebar(AxesArea(0).Length, Ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            If StrAxes Is Nothing Then
                Return ""
            End If

            If StrAxes = "" Then
                Return ""
            End If

            Orderid = GetOrderId(1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            ' StrAxes is still "" here, so several regions with no containing match give "".
            Return StrAxes
        End If
    End Function

    ''' <summary>
    ''' 获取门窗的轴网位置编号
    ''' </summary>
    Public Function GetDoorAxesNum(obj As GraphicsBlock, ByRef OrderId As Integer) As String
        ' Door and window lookup: the same stages as GetGirderAxesNum1, except that a containing
        ' region without labels is skipped and the next region is tried instead of ending the
        ' search.
        Dim StrAxes As String = ""

        If IsNothing(AxesArea) Then
            Return ""
        End If

        Dim ps() As PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then
            Return ""
        End If


        For i = 0 To AxesArea.Length - 1
            Dim ii As Integer = 0
            For ii = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(GraphicsMathLib.ComponentMath.PointDblToPoint(ps(ii))) = True Then
                    Exit For
                End If
            Next

            If ii >= ps.Length Then
                Continue For
            End If

            Dim LIS1 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            ' An empty StrAxes lets the loop move on to the next containing region.
            If StrAxes Is Nothing Or StrAxes = "" Then
                Continue For
            End If

            OrderId = GetOrderId(i + 1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        '如果只有1个轴网区域，直接输出
        If AxesArea.Length = 1 Then
            ' Reached when no region both contains a block point and yields labels.
            Dim LIS11 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            '获取纬线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            If StrAxes Is Nothing Or StrAxes = "" Then
                Return ""
            End If

            OrderId = GetOrderId(1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            Dim DisMin As Double = Double.MaxValue
            Dim PtObj As New PointDouble
            PtObj.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
            ' The centre of the bounding rectangle is the point measured against each region's
            ' nearest grid line.
            PtObj.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2

            Dim StrAxes1 As String = ""
            Dim IsInt As Boolean = False
            For i = 0 To AxesArea.Length - 1
                Dim LIS1 As String = ""
                Dim sbh As String = ""
                Dim LrUD As String = ""

                Dim lt As New AxesLineType
                '获取纬线相交的轴网编号
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取经线相交的轴网编号
                lt = New AxesLineType
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, LrUD, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, LrUD)
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                ' A region replaces the result only when it lowered DisMin in this iteration, and
                ' StrAxes1 carries the labels of the earlier regions as well.
                If IsInt Then
                    IsInt = False
                    StrAxes = StrAxes1.Substring(0, StrAxes1.Length - 1)
                    OrderId = GetOrderId(i + 1, sbh, LrUD)
                End If

            Next

            ' Holds the last winning region's text, or the arc labels appended with their trailing
            ' ×, or "".
            Return StrAxes

        End If

    End Function

    ''' <summary>
    ''' 获取楼层框轴网及序号
    ''' </summary>
    Public Function GetQFGAxesNum(obj As GraphicsBlock, ByRef OrderId As Integer) As String
        ' Same stages and rules as GetDoorAxesNum: LineArea lookups in the first containing region
        ' that yields labels, a single-region fallback, and ranking by nearest grid line when
        ' there are several regions.
        Dim StrAxes As String = ""

        If IsNothing(AxesArea) Then
            Return ""
        End If

        Dim ps() As PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then
            Return ""
        End If

        For i = 0 To AxesArea.Length - 1
            Dim ii As Integer = 0
            For ii = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(GraphicsMathLib.ComponentMath.PointDblToPoint(ps(ii))) = True Then
                    Exit For
                End If
            Next

            ' No block point lies inside this region, so it is skipped.
            If ii >= ps.Length Then
                Continue For
            End If

            Dim LIS1 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, LIS1, LrUD)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, LIS1, OrderLR)
            If LIS1 <> "" Then
                StrAxes = StrAxes & LIS1 & "×"
                LIS1 = ""
            End If

            ' A containing region without labels does not end the search.
            If StrAxes Is Nothing Or StrAxes = "" Then
                Continue For
            End If

            OrderId = GetOrderId(i + 1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Next

        '如果只有1个轴网区域，直接输出
        If AxesArea.Length = 1 Then
            Dim LIS11 As String = ""
            Dim LrUD As String = ""
            Dim sbh As String = ""
            Dim OrderLR As String = ""
            '获取纬线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取经线相交的轴网编号
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, LIS11, LrUD)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            '获取弧线相交的轴网编号
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, LIS11, OrderLR)
            If LIS11 <> "" Then
                StrAxes = StrAxes & LIS11 & "×"
                LIS11 = ""
            End If

            If StrAxes Is Nothing Or StrAxes = "" Then
                Return ""
            End If

            OrderId = GetOrderId(1, LrUD, OrderLR)
            Return StrAxes.Substring(0, StrAxes.Length - 1)
        Else
            Dim DisMin As Double = Double.MaxValue
            Dim PtObj As New PointDouble
            PtObj.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
            ' The reference point is the middle of the bounding rectangle, e.g. YMin 0 and YMax 50
            ' give Y = 25.
            PtObj.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2

            Dim StrAxes1 As String = ""
            Dim IsInt As Boolean = False
            For i = 0 To AxesArea.Length - 1
                Dim LIS1 As String = ""
                Dim sbh As String = ""
                Dim LrUD As String = ""

                Dim lt As New AxesLineType
                '获取纬线相交的轴网编号
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, LIS1, sbh, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取经线相交的轴网编号
                lt = New AxesLineType
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, LIS1, LrUD, lt)
                If lt.AxesNum <> "" Then
                    Dim MinDis2 As Double = GraphicsMathLib.ComponentMath.GetPtToLine(lt.pt1, lt.pt2, PtObj)
                    If MinDis2 < DisMin Then
                        DisMin = MinDis2
                        IsInt = True
                    End If
                End If

                If LIS1 <> "" Then
                    StrAxes1 = StrAxes1 & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, LIS1, sbh)
                ' Arc labels go to StrAxes and are overwritten whenever this region or a later one
                ' wins below.
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                '获取弧线相交的轴网编号
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, LIS1, LrUD)
                If LIS1 <> "" Then
                    StrAxes = StrAxes & LIS1 & "×"
                    LIS1 = ""
                End If

                If IsInt Then
                    IsInt = False
                    StrAxes = StrAxes1.Substring(0, StrAxes1.Length - 1)
                    OrderId = GetOrderId(i + 1, sbh, LrUD)
                End If

            Next

            ' Holds the last winning region's text, or the arc labels appended with their trailing
            ' ×, or "".
            Return StrAxes

        End If

    End Function


    ''' <summary>
    ''' 获取区域的点集
    ''' </summary>
    Public Sub GetObjPs(obj As GraphicsBlock, ByRef ps() As PointDouble)
        ' Turns a block into the point array used by the containment and label queries: a
        ' polyline's own points, an arc's chord ends plus two height points, a circle's bounding
        ' square, or the pieces of a union block. A Nothing block returns at once, leaving ps as
        ' the caller passed it.
        If obj Is Nothing Then
            Return
        End If

        ' ps becomes an empty array, not Nothing, before any branch runs, so a union block with no
        ' pieces yields an empty array.
        ReDim ps(-1)

        '矩形块
        If TypeOf obj Is PolyLineBlock Then
            ReDim ps(CType(obj, PolyLineBlock).ps.Length - 1)
            ' Arrays are reference types, so ps now refers to the block's own point array, and
            ' changes a caller makes through ps reach the block.
            ps = CType(obj, PolyLineBlock).ps
        ElseIf TypeOf obj Is ArcBlock Then
            Dim ps1(1) As PointDouble
            obj.GetBegEndPoint(ps1(0), ps1(1))
            ReDim ps(3)
            ps(0) = ps1(0)
            ps(1) = ps1(1)

            ' Dis starts as the half-chord, becomes the centre-to-chord distance sqrt(r² − half²),
            ' and ends as r minus that, the arc's height above its chord. E.g. ends (0,0) and
            ' (8,0) with radius 5: half 4, sqrt(25 − 16) = 3, height 2. A radius below the
            ' half-chord makes Math.Sqrt return NaN.
            Dim Dis As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps(0), ps(1)) / 2
            Dis = Math.Sqrt((GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj.DblMbr) * GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj.DblMbr)) - (Dis * Dis))
            Dis = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj.DblMbr) - Dis
            ' Both chord ends are moved by that height at the chord angle plus 90, so together
            ' with the ends they form a quadrilateral on one side of the chord; which side follows
            ' from GetLineAngle and GetExtendPt.
            Dim ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(ps(0), ps(1)) + 90

            ps(2) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(0), ang, Dis)
            ps(3) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(1), ang, Dis)
        ElseIf TypeOf obj Is EllipseBlock Then '圆
            ' A circle is represented by the corners of its bounding square: (x−r, y+r), (x−r,
            ' y−r), (x+r, y−r), (x+r, y+r). CInt rounds the radius to a whole number with banker's
            ' rounding, e.g. 12.5 becomes 12.
            ReDim ps(3)
            Dim ptO As PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim r As Integer = CInt(GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj.DblMbr))

            ps(0).X = ptO.X - r
            ps(0).Y = ptO.Y + r
            ps(1).X = ptO.X - r
            ps(1).Y = ptO.Y - r
            ps(2).X = ptO.X + r
            ps(2).Y = ptO.Y - r
            ps(3).X = ptO.X + r
            ps(3).Y = ptO.Y + r
        Else
            ' Any other block type is cast to UnionBlock, so a type that is not one raises
            ' InvalidCastException; a union with no pieces returns with ps empty.
            If (CType(obj, UnionBlock)).data.Count = 0 Then Return

            Dim nUb = (CType(obj, UnionBlock)).data.Count
            ' Each piece appends to ps: a polyline piece its first two points, and any other piece
            ' its two end points plus the two height points computed as for ArcBlock.
            For i = 1 To nUb
                If TypeOf (CType(obj, UnionBlock)).data(i) Is PolyLineBlock Then
                    If ps Is Nothing Then
                        ReDim ps(1)
                        ps(0) = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(0)
                        ps(1) = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(1)
                    Else
                        ' ps was reset to an empty array above, so pieces are appended through
                        ' these Preserve branches. An upper bound of Length + 1 grows the array by
                        ' two, e.g. from 0 to 2 elements, and the new points fill the last two
                        ' slots.
                        ReDim Preserve ps(ps.Length + 1)
                        ps(ps.Length - 2) = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(0)
                        ps(ps.Length - 1) = CType(CType(obj, UnionBlock).data(i), PolyLineBlock).ps(1)
                    End If
                Else
                    Dim ps1(1) As PointDouble
                    ' GetBegEndPt supplies the piece's start and end points, which serve as the
                    ' chord ends.
                    GraphicsMathLib.ComponentMath.GetBegEndPt(CType(obj, UnionBlock).data(i), ps1(0), ps1(1))
                    If ps Is Nothing Then
                        ReDim ps(3)
                        ps(0) = ps1(0)
                        ps(1) = ps1(1)

                        Dim Dis As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps(0), ps(1)) / 2
                        Dis = Math.Sqrt((GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(obj, UnionBlock).data(i).DblMbr) * GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(obj, UnionBlock).data(i).DblMbr)) - (Dis * Dis))
                        Dis = GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(obj, UnionBlock).data(i).DblMbr) - Dis
                        Dim ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(ps(0), ps(1)) + 90


                        ps(2) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(0), ang, Dis)
                        ps(3) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(1), ang, Dis)
                    Else
                        ' An upper bound of Length + 3 adds four slots: chord ends at Length − 4
                        ' and Length − 3, and height points at Length − 2 and Length − 1; e.g. 2
                        ' elements grow to 6.
                        ReDim Preserve ps(ps.Length + 3)
                        ps(ps.Length - 4) = ps1(0)
                        ps(ps.Length - 3) = ps1(1)

                        Dim Dis As Double = GraphicsMathLib.ComponentMath.CalcDistance(ps(ps.Length - 4), ps(ps.Length - 3)) / 2
                        Dis = Math.Sqrt((GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(obj, UnionBlock).data(i).DblMbr) * GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(obj, UnionBlock).data(i).DblMbr)) - (Dis * Dis))
                        Dis = GraphicsMathLib.ComponentMath.GetRadiusByMbr(CType(obj, UnionBlock).data(i).DblMbr) - Dis
                        Dim ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(ps(ps.Length - 4), ps(ps.Length - 3)) + 90

                        ps(ps.Length - 2) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(ps.Length - 4), ang, Dis)
                        ps(ps.Length - 1) = GraphicsMathLib.ComponentMath.GetExtendPt(ps(ps.Length - 3), ang, Dis)
                    End If
                End If

            Next

        End If
    End Sub

End Class
