''' <summary>
''' Finds the axis-grid labels that a CAD graphics block lies on and returns them as one string
''' joined by "×". Through the ByRef OrderId argument it also returns a numeric sort key. GetObjPs
''' turns each block into a point array laid out in pairs. IsIntAxes, or a plain point-in-path test,
''' then uses those points to pick an entry of AxesArea, and AxesObj looks labels up in that entry's
''' UD, LR, Angle and Length sets. Most lookups choose the area in stages: first an area the block
''' touches, then the only area when there is just one, then the area whose matched straight axis
''' line is nearest the block's bounding box. GetOrderId packs the area index and the numbers
''' returned by the lookups into one Integer, and AxesObj receives the CAD core and AxesArea only
''' through Init.
''' </summary>
Public NotInheritable Class AxisClass
    ''' <summary>
    ''' Performs every label lookup below; the only place it receives the CAD core, paper id and
    ''' AxesArea is the InitAexs call in Init.
    ''' </summary>
    Dim AxesObj As New AxesTableClass
    Dim CadObj As CadLib.CadCore

    ''' <summary>
    ''' Keeps the CAD core and passes it, the paper id and the current AxesArea array to
    ''' AxesObj.InitAexs. The lookups then read AxesArea, and most of them return Nothing or ""
    ''' while it is Nothing.
    ''' </summary>
    Public Sub Init(ByVal theCadobj As CadLib.CadCore, ByVal PaperId As Integer)
        CadObj = theCadobj
        AxesObj.InitAexs(theCadobj, PaperId, AxesArea)
    End Sub
    ''' <summary>
    ''' Areas are searched in index order; each element gives a path for containment tests and UD,
    ''' LR, Angle and Length sets for AxesObj. Its index plus one becomes the area number inside
    ''' GetOrderId, so reordering the array changes OrderId values.
    ''' </summary>
    Public AxesArea() As AxesArea = Nothing

    ''' <summary>
    ''' Tells whether a block's points touch an area path. Each point is probed twice, nudged one
    ''' unit diagonally up-right and down-left, so a point lying exactly on an edge can still
    ''' register. The midpoint of each consecutive pair is then tested, which matches the paired
    ''' layout GetObjPs builds. Falling through every test reaches End Function without a Return,
    ''' which yields False.
    ''' </summary>
    Private Function IsIntAxes(ByVal Path As Drawing2D.GraphicsPath, ByVal ps() As CadLib.PointDouble) As Boolean
        If Path Is Nothing Or ps Is Nothing Then Return False
        Dim p1, p2 As PointF
        p2 = New PointF
        Dim i As Integer
        For i = 0 To ps.Length - 1
            ' Example: point (10.4, 5) is probed at (11.4, 6) and then at (9.4, 4), in single
            ' precision.
            p2.X = CSng(ps(i).X) + 1 : p2.Y = CSng(ps(i).Y) + 1
            If Path.IsVisible(p2) Then Return True
            p2.X = CSng(ps(i).X) - 1 : p2.Y = CSng(ps(i).Y) - 1
            If Path.IsVisible(p2) Then Return True
        Next
        p1 = New PointF
        ' Step 2 walks the pairs: with 4 points i is 0 and then 2, testing the midpoints of points
        ' 0–1 and 2–3; with an odd count the last point gets no midpoint.
        For i = 0 To ps.Length - 2 Step 2
            p1.X = CSng(ps(i).X + ps(i + 1).X) / 2
            p1.Y = CSng(ps(i).Y + ps(i + 1).Y) / 2
            If Path.IsVisible(p1) Then Return True
        Next

    End Function

    ''' <summary>
    ''' Sets OrderId and returns the labels in three stages. First it takes the first area that
    ''' IsIntAxes accepts and that yields any label; next, the only area when exactly one exists;
    ''' last, the area whose matched straight line is nearest the block. It returns Nothing when
    ''' AxesArea is Nothing, when the block gives no points, or when the last stage marks no area.
    ''' </summary>
    Public Function GetAxesNum(ByVal Obj As CadLib.GraphicsBlock, ByRef OrderId As Integer) As String
        ' Cleared first so that every path which finds nothing leaves OrderId at 0.
        OrderId = 0
        Dim ps() As CadLib.PointDouble = Nothing
        GetObjPs(Obj, ps)

        Dim ReturnString As String = Nothing
        If AxesArea Is Nothing Then Return ReturnString
        If ps Is Nothing OrElse ps.Length = 0 Then Return ReturnString

        For i = 0 To AxesArea.Length - 1
            If IsIntAxes(AxesArea(i).path, ps) Then

                '只有一个轴网区的情况
                Dim Axesi1, Tempi1, Temp1 As String
                ' The fourth argument of the UD and Angle calls collects into Axesi1 and that of
                ' the LR and Length calls into Temp1; GetOrderId turns these two strings into the
                ' sort key.
                Tempi1 = ""
                Axesi1 = ""
                Temp1 = ""
                AxesObj.GetAxesNum(AxesArea(i).UD, ps, Tempi1, Axesi1)
                ' Each found label is appended with a trailing "×", so labels L1 and L2 build
                ' "L1×L2×". Tempi1 is cleared so that a following call which leaves it untouched
                ' does not append the same label twice.
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, Tempi1, Temp1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

                ' Angle and Length are searched with GetArcAxesNum and feed the same two order
                ' strings as UD and LR.
                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Tempi1, Axesi1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Tempi1, Temp1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

                ' Using & on Nothing yields a string, so ReturnString is still Nothing only when
                ' all four calls found nothing; such an area is skipped and the search goes on.
                If ReturnString Is Nothing Then Continue For
                OrderId = GetOrderId(i + 1, Axesi1, Temp1)
                ' Substring drops the trailing "×": "L1×L2×" becomes "L1×L2".
                Return ReturnString.Substring(0, ReturnString.Length - 1)
            End If
        Next

        ' Second stage: with one area its labels are looked up whether or not IsIntAxes accepted
        ' it, so a block outside the lone area's path is still numbered when the lookups find
        ' labels for its points.
        If AxesArea.Length = 1 Then

            Dim Tempi1, Axesi1, Temp1 As String
            Tempi1 = ""
            Axesi1 = ""
            Temp1 = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

            ' Unlike the first stage this gives "" rather than Nothing when nothing is found, and
            ' OrderId stays 0.
            If ReturnString Is Nothing Then Return ""
            OrderId = GetOrderId(1, Axesi1, Temp1)
            Return ReturnString.Substring(0, ReturnString.Length - 1)

        End If

        '多个轴网区的情况
        Dim MinDist As Double = Double.MaxValue
        ' Distances are measured from the point ComponentMath.GetOriginPtByMbr derives from the
        ' block's bounding box. MinDist carries across areas, so the winner is the area holding
        ' the nearest matched line overall.
        Dim pt1 As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
        Dim Axes3 As String = ""
        Dim IsMark As Boolean = False

        For i = 0 To AxesArea.Length - 1
            Axes3 = ""
            Dim Axesi0 As String = ""
            Dim Axesi1, Temp As String
            Axesi1 = ""
            Temp = ""
            Dim al As New AxesLineType
            Dim iDist As Double
            ' This overload also fills al with the matched straight line. Only UD and LR lines are
            ' measured, so an area that matches only on its arc sets never becomes the winner.
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, Axesi0, Axesi1, al)
            If al.AxesNum <> "" Then
                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                ' Strict < means that on a tie the earlier area keeps the result. Example: a UD
                ' line at 3.0 in area 1, then an LR line at 2.5 in area 2, gives area 2's text and
                ' OrderId.
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            al = New AxesLineType
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, Axesi0, Temp, al)
            If al.AxesNum <> "" Then
                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Axesi0, Axesi1)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Axesi0, Temp)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            ' IsMark is reset so that a later area takes over only with a strictly closer line;
            ' the text is this area's Axes3 without its trailing "×".
            If IsMark Then
                IsMark = False
                ReturnString = Axes3.Substring(0, Axes3.Length - 1)
                OrderId = GetOrderId(i + 1, Axesi1, Temp)
            End If
        Next

        ' Still Nothing when no area produced a measured line.
        Return ReturnString
    End Function

    ''' <summary>
    ''' Same three stages, early returns and results as GetAxesNum, except that in the first stage
    ''' the UD set is searched with AxesObj.GetAxesBoardNum instead of GetAxesNum.
    ''' </summary>
    Public Function GetAxesBoardNum(ByVal Obj As CadLib.GraphicsBlock, ByRef OrderId As Integer) As String
        OrderId = 0
        Dim ps() As CadLib.PointDouble = Nothing
        GetObjPs(Obj, ps)

        Dim ReturnString As String = Nothing
        If AxesArea Is Nothing Then Return ReturnString
        If ps Is Nothing OrElse ps.Length = 0 Then Return ReturnString

        For i = 0 To AxesArea.Length - 1
            If IsIntAxes(AxesArea(i).path, ps) Then

                '只有一个轴网区的情况
                Dim Axesi1, Tempi1, Temp1 As String
                Tempi1 = ""
                Axesi1 = ""
                Temp1 = ""
                ' The only call that differs from GetAxesNum; its fourth argument still feeds
                ' Axesi1 for the order key.
                AxesObj.GetAxesBoardNum(AxesArea(i).UD, ps, Tempi1, Axesi1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
                AxesObj.GetAxesNum(AxesArea(i).LR, ps, Tempi1, Temp1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

                AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Tempi1, Axesi1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
                AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Tempi1, Temp1)
                If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

                If ReturnString Is Nothing Then Continue For
                OrderId = GetOrderId(i + 1, Axesi1, Temp1)
                Return ReturnString.Substring(0, ReturnString.Length - 1)
            End If
        Next

        ' This single-area fallback matches GetAxesNum's, including the "" result.
        If AxesArea.Length = 1 Then

            Dim Tempi1, Axesi1, Temp1 As String
            Tempi1 = ""
            Axesi1 = ""
            Temp1 = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""

            If ReturnString Is Nothing Then Return ""
            OrderId = GetOrderId(1, Axesi1, Temp1)
            Return ReturnString.Substring(0, ReturnString.Length - 1)

        End If

        '多个轴网区的情况
        Dim MinDist As Double = Double.MaxValue
        ' The nearest-line stage matches GetAxesNum's: it measures from the bounding-box point,
        ' and only a strictly closer line switches the chosen area.
        Dim pt1 As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(Obj.DblMbr)
        Dim Axes3 As String = ""
        Dim IsMark As Boolean = False

        For i = 0 To AxesArea.Length - 1
            Axes3 = ""
            Dim Axesi0 As String = ""
            Dim Axesi1, Temp As String
            Axesi1 = ""
            Temp = ""
            Dim al As New AxesLineType
            Dim iDist As Double
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, Axesi0, Axesi1, al)
            If al.AxesNum <> "" Then
                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            al = New AxesLineType
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, Axesi0, Temp, al)
            If al.AxesNum <> "" Then
                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Axesi0, Axesi1)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Axesi0, Temp)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            If IsMark Then
                IsMark = False
                ReturnString = Axes3.Substring(0, Axes3.Length - 1)
                OrderId = GetOrderId(i + 1, Axesi1, Temp)
            End If
        Next

        Return ReturnString
    End Function

    ''' <summary>
    ''' Packs the area number and two order strings into one sortable Integer. The area counts
    ''' 100,000,000 each. The first string adds its number × 1,000,000 plus any part after "-" ×
    ''' 10,000. The second adds its number × 100 plus any part after "-" as is. Example: Axesid 2,
    ''' LR "3-1" and UD "5" give 200,000,000 + 3,010,000 + 500 = 203,010,500. Callers pass the
    ''' UD/Angle string as LR and the LR/Length string as UD.
    ''' </summary>
    Private Function GetOrderId(ByVal Axesid As Integer, ByVal LR As String, ByVal UD As String) As Integer
        ' Axesid 22 or more exceeds Integer.MaxValue and raises OverflowException unless integer
        ' overflow checks are turned off for the project.
        Dim tt As Integer = Axesid * 100000000
        Dim I1, I2 As Integer
        I1 = 0 : I2 = 0
        ' An empty or Nothing string adds 0, so a block matched on only one axis still gets a key.
        If UD Is Nothing OrElse UD = "" Then
            I2 = 0
        ElseIf UD.Contains("-") Then
            Dim i3, i4 As Integer
            ' The text before the first "-" and the text after it must each convert with CInt,
            ' otherwise InvalidCastException is raised; "4-2" gives 4 × 100 + 2 = 402.
            i3 = CInt(UD.Substring(0, UD.IndexOf("-"c)))
            i4 = CInt(UD.Substring(UD.IndexOf("-"c) + 1, UD.Length - UD.IndexOf("-"c) - 1))
            I2 = i3 * 100 + i4
        Else
            ' Without "-" the whole string is the number: "7" gives 700, leaving the last two
            ' digits free for a sub-number.
            I2 = CInt(UD) * 100
        End If

        If LR Is Nothing OrElse LR = "" Then
            I1 = 0
        ElseIf LR.Contains("-") Then
            Dim i3, i4 As Integer
            i3 = CInt(LR.Substring(0, LR.IndexOf("-"c)))
            i4 = CInt(LR.Substring(LR.IndexOf("-"c) + 1, LR.Length - LR.IndexOf("-"c) - 1))
            ' The parts stay in separate digit ranges only while every number and sub-number is
            ' below 100; for example i4 of 100 would add 1,000,000, the same as one more main
            ' number.
            I1 = i3 * 1000000 + i4 * 10000
        Else
            I1 = CInt(LR) * 1000000
        End If

        Return tt + I1 + I2
    End Function

    ''' <summary>
    ''' Returns the labels of the first area, in index order, where the whole-block lookups
    ''' GetLineAreaAxesNum and GetLineAreaArcAxesNum find anything. No containment test, fallback or
    ''' distance stage is used. AxesArea must be set, because its Length is read directly. Returns
    ''' "" when no area matches, and Orderid then keeps the caller's value.
    ''' </summary>
    Public Function GetWallAxesNum(ByVal obj As CadLib.GraphicsBlock, ByRef Orderid As Integer) As String
        Dim ReturnString As String = ""
        For i = 0 To AxesArea.Length - 1
            Dim Axesi0, Axesi1, Temp As String
            Axesi0 = "" : Axesi1 = "" : Temp = ""
            ' Here the UD and Angle order strings collect into Axesi1 and the LR and Length ones
            ' into Axesi0; both go to GetOrderId in that order.
            AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, Temp, Axesi1)
            If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
            AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, Temp, Axesi0)
            If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, Temp, Axesi1)
            If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
            AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, Temp, Axesi0)
            If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
            If ReturnString Is Nothing Then Continue For
            ' ReturnString starts as "" and is only ever appended to, so this empty check is what
            ' moves the search on to the next area.
            If ReturnString = "" Then Continue For
            Orderid = GetOrderId(i + 1, Axesi1, Axesi0)
            Return ReturnString.Substring(0, ReturnString.Length - 1)
        Next


        Return ReturnString
    End Function

    ''' <summary>
    ''' Picks the first area whose path contains any of the block's points and looks labels up there
    ''' with the small-area lookups. A containing area with no label is skipped. There is no
    ''' fallback, so the result is "" when no area qualifies, and OrderId is not written then.
    ''' </summary>
    Public Function GetPoleAxesNum(ByVal obj As CadLib.GraphicsBlock, ByRef OrderId As Integer) As String
        Dim ReturnString As String = ""
        If AxesArea Is Nothing Then Return ""
        Dim ps() As CadLib.PointDouble = Nothing
        ' Points are tested as they are, after PointDblToPoint, without IsIntAxes' one-unit nudges
        ' or midpoints.
        GetObjPs(obj, ps)
        If ps Is Nothing Then Return ""
        For i = 0 To AxesArea.Length - 1
            Dim m As Integer = 0
            ' A For loop that runs to the end leaves m at ps.Length, so m < ps.Length below means
            ' Exit For fired on a contained point. With an empty array m stays 0 and the test
            ' fails.
            For m = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(ComponentMath.PointDblToPoint(ps(m))) Then Exit For
            Next

            If m < ps.Length Then
                Dim Axesi0, Axesi1, Temp As String
                Axesi0 = "" : Axesi1 = "" : Temp = ""
                ' The small-area lookups receive the block itself rather than the point array
                ' built above.
                AxesObj.GetSamllAreaAxesNum(AxesArea(i).UD, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetSamllAreaAxesNum(AxesArea(i).LR, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetSmallAreaArcAxesNum(AxesArea(i).Angle, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetSmallAreaArcAxesNum(AxesArea(i).Length, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                If ReturnString Is Nothing Then Continue For
                If ReturnString = "" Then Continue For
                OrderId = GetOrderId(i + 1, Axesi1, Axesi0)
                Return ReturnString.Substring(0, ReturnString.Length - 1)
            End If


        Next

        Return ""

    End Function

    ''' <summary>
    ''' Uses three stages like GetAxesNum, with different tests. First it takes the first area
    ''' containing any raw block point and runs the whole-block line-area lookups. Next comes the
    ''' lone area with point lookups, then the nearest matched line measured from the box centre. A
    ''' containing area that yields no label ends the search with "" at once.
    ''' </summary>
    Public Function GetGirderAxesNum1(ByVal obj As CadLib.GraphicsBlock, ByRef Orderid As Integer) As String
        Dim ReturnString As String = ""

        If AxesArea Is Nothing Then Return ""
        Dim ps() As CadLib.PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then Return ""
        For i = 0 To AxesArea.Length - 1
            Dim j As Integer = 0
            ' Same completion test as GetPoleAxesNum: j reaches ps.Length only when no point lies
            ' inside the path.
            For j = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(ComponentMath.PointDblToPoint(ps(j))) Then Exit For
            Next

            If j < ps.Length Then
                Dim Axesi0, Axesi1, Temp As String
                Axesi0 = "" : Axesi1 = "" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                If ReturnString Is Nothing Then Continue For
                ' Returns here instead of trying later areas or the fallback stages, so no area
                ' after the first containing one is consulted.
                If ReturnString = "" Then Return ""
                Orderid = GetOrderId(i + 1, Axesi1, Axesi0)
                Return ReturnString.Substring(0, ReturnString.Length - 1)
            End If


        Next

        '大梁有可能压在一个大的轴网上
        If AxesArea.Length = 1 Then
            ' Reached only when no area contains a block point; the lone area's point lookups are
            ' tried anyway, and "" comes back when they find nothing.
            Dim Tempi1, Axesi1, Temp1 As String
            Tempi1 = ""
            Axesi1 = ""
            Temp1 = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            If ReturnString Is Nothing OrElse ReturnString = "" Then Return ""
            Orderid = GetOrderId(1, Axesi1, Temp1)
            Return ReturnString.Substring(0, ReturnString.Length - 1)
        End If

        Dim MinDist As Double = Double.MaxValue
        Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble
        ' The box centre is the midpoint of the bounding-box extents: XMin 0, XMax 10, YMin 4 and
        ' YMax 8 give (5, 6).
        pt1.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
        pt1.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2
        Dim Axes3 As String = ""
        Dim IsMark As Boolean = False
        For i = 0 To AxesArea.Length - 1
            Axes3 = ""
            Dim Axesi0, Axesi1, Temp As String
            Axesi0 = "" : Axesi1 = "" : Temp = ""
            Dim al As New AxesLineType
            Dim iDist As Double
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, Axesi0, Axesi1, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            al = New AxesLineType
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, Axesi0, Temp, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Axesi0, Axesi1)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Axesi0, Temp)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            ' As in GetAxesNum, the last strictly closer area wins and replaces the text and
            ' Orderid.
            If IsMark Then
                IsMark = False
                ReturnString = Axes3.Substring(0, Axes3.Length - 1)
                Orderid = GetOrderId(i + 1, Axesi1, Temp)
            End If
        Next

        ' "" when no area produced a measured line, since the first stage left ReturnString
        ' untouched.
        Return ReturnString
    End Function

    ''' <summary>
    ''' Runs the same three stages as GetGirderAxesNum1, with the same lookups, early exits and
    ''' centre point.
    ''' </summary>
    Public Function GetGirderAxesNum(ByVal obj As CadLib.GraphicsBlock, ByRef Orderid As Integer) As String
        Dim pt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
        Dim ReturnString As String = ""

        If AxesArea Is Nothing Then Return ""


        Dim ps() As CadLib.PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then Return ""
        For i = 0 To AxesArea.Length - 1
            Dim j As Integer = 0
            For j = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(ComponentMath.PointDblToPoint(ps(j))) Then Exit For
            Next
            ' Here too a containing area ends the search, giving "" when its lookups find nothing.
            If j < ps.Length Then
                Dim Axesi0, Axesi1, Temp As String
                Axesi0 = "" : Axesi1 = "" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                If ReturnString Is Nothing Then Continue For
                If ReturnString = "" Then Return ""
                Orderid = GetOrderId(i + 1, Axesi1, Axesi0)
                Return ReturnString.Substring(0, ReturnString.Length - 1)

            End If

        Next

        '大梁有可能压在一个大的轴网上
        If AxesArea.Length = 1 Then
            Dim Tempi1, Axesi1, Temp1 As String
            Tempi1 = ""
            Axesi1 = ""
            Temp1 = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            If ReturnString Is Nothing OrElse ReturnString = "" Then Return ""
            Orderid = GetOrderId(1, Axesi1, Temp1)
            Return ReturnString.Substring(0, ReturnString.Length - 1)
        End If

        Dim MinDist As Double = Double.MaxValue
        Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble
        ' The nearest-line stage measures from the bounding-box centre, not from the
        ' GetOriginPtByMbr point that GetAxesNum uses.
        pt1.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
        pt1.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2
        Dim Axes3 As String = ""
        Dim IsMark As Boolean = False
        For i = 0 To AxesArea.Length - 1
            Axes3 = ""
            Dim Axesi0, Axesi1, Temp As String
            Axesi0 = "" : Axesi1 = "" : Temp = ""
            Dim al As New AxesLineType
            Dim iDist As Double
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, Axesi0, Axesi1, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            al = New AxesLineType
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, Axesi0, Temp, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Axesi0, Axesi1)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Axesi0, Temp)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            If IsMark Then
                IsMark = False
                ReturnString = Axes3.Substring(0, Axes3.Length - 1)
                Orderid = GetOrderId(i + 1, Axesi1, Temp)
            End If
        Next

        Return ReturnString
    End Function

    ''' <summary>
    ''' Same stages as GetGirderAxesNum1, except that a containing area whose lookups find no label
    ''' is skipped rather than ending the search, so later containing areas and both fallbacks still
    ''' get a chance.
    ''' </summary>
    Public Function GetDoorAxesNum(ByVal obj As CadLib.GraphicsBlock, ByRef OrderId As Integer) As String
        Dim ReturnString As String = ""

        If AxesArea Is Nothing Then Return ""

        Dim ps() As CadLib.PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then Return ""
        For i = 0 To AxesArea.Length - 1
            Dim j As Integer = 0
            For j = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(ComponentMath.PointDblToPoint(ps(j))) Then Exit For
            Next

            If j < ps.Length Then

                Dim Axesi0, Axesi1, Temp As String
                Axesi0 = "" : Axesi1 = "" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                ' ReturnString is never Nothing here, so the "" comparison decides, and a
                ' label-less area moves the loop on.
                If ReturnString Is Nothing Or ReturnString = "" Then Continue For
                OrderId = GetOrderId(i + 1, Axesi1, Axesi0)
                Return ReturnString.Substring(0, ReturnString.Length - 1)
            End If

        Next

        '门有可能压在一个大的轴网上
        If AxesArea.Length = 1 Then
            ' This lone-area fallback matches the girder versions and returns "" with OrderId
            ' untouched when nothing is found.
            Dim Tempi1, Axesi1, Temp1 As String
            Tempi1 = ""
            Axesi1 = ""
            Temp1 = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            If ReturnString Is Nothing Or ReturnString = "" Then Return ""
            OrderId = GetOrderId(1, Axesi1, Temp1)
            Return ReturnString.Substring(0, ReturnString.Length - 1)
        End If

        Dim MinDist As Double = Double.MaxValue
        Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble
        ' Distances in this stage are measured from the bounding-box centre, as in
        ' GetGirderAxesNum1.
        pt1.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
        pt1.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2
        Dim Axes3 As String = ""
        Dim IsMark As Boolean = False
        For i = 0 To AxesArea.Length - 1
            Axes3 = ""
            Dim Axesi0, Axesi1, Temp As String
            Axesi0 = "" : Axesi1 = "" : Temp = ""
            Dim al As New AxesLineType
            Dim iDist As Double
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, Axesi0, Axesi1, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            al = New AxesLineType
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, Axesi0, Temp, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Axesi0, Axesi1)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Axesi0, Temp)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            If IsMark Then
                IsMark = False
                ReturnString = Axes3.Substring(0, Axes3.Length - 1)
                OrderId = GetOrderId(i + 1, Axesi1, Temp)
            End If
        Next

        Return ReturnString
    End Function

    ''' <summary>
    ''' Follows the same steps as GetDoorAxesNum. It runs a containment test on raw points with
    ''' whole-block lookups and skips label-less areas. Then it tries the lone-area fallback, then
    ''' the nearest matched line from the box centre.
    ''' </summary>
    Public Function GetQFGAxesNum(ByVal obj As CadLib.GraphicsBlock, ByRef OrderId As Integer) As String
        Dim ReturnString As String = ""

        If AxesArea Is Nothing Then Return ""

        Dim ps() As CadLib.PointDouble = Nothing
        GetObjPs(obj, ps)

        If ps Is Nothing Then Return ""
        For i = 0 To AxesArea.Length - 1
            Dim j As Integer = 0
            For j = 0 To ps.Length - 1
                If AxesArea(i).path.IsVisible(ComponentMath.PointDblToPoint(ps(j))) Then Exit For
            Next

            If j < ps.Length Then

                Dim Axesi0, Axesi1, Temp As String
                Axesi0 = "" : Axesi1 = "" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).UD, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaAxesNum(AxesArea(i).LR, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Angle, obj, Temp, Axesi1)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                AxesObj.GetLineAreaArcAxesNum(AxesArea(i).Length, obj, Temp, Axesi0)
                If Temp <> "" Then ReturnString = ReturnString & Temp & "×" : Temp = ""
                ' A containing area with no labels is passed over instead of stopping the search.
                If ReturnString Is Nothing Or ReturnString = "" Then Continue For
                OrderId = GetOrderId(i + 1, Axesi1, Axesi0)
                Return ReturnString.Substring(0, ReturnString.Length - 1)
            End If

        Next

        '圈粱有可能压在一个大的轴网上
        If AxesArea.Length = 1 Then
            ' Reached only when no area contains a block point; the single area's point lookups
            ' are tried anyway.
            Dim Tempi1, Axesi1, Temp1 As String
            Tempi1 = ""
            Axesi1 = ""
            Temp1 = ""
            AxesObj.GetAxesNum(AxesArea(0).UD, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetAxesNum(AxesArea(0).LR, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Angle, ps, Tempi1, Axesi1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            AxesObj.GetArcAxesNum(AxesArea(0).Length, ps, Tempi1, Temp1)
            If Tempi1 <> "" Then ReturnString = ReturnString & Tempi1 & "×" : Tempi1 = ""
            If ReturnString Is Nothing Or ReturnString = "" Then Return ""
            OrderId = GetOrderId(1, Axesi1, Temp1)
            Return ReturnString.Substring(0, ReturnString.Length - 1)
        End If

        Dim MinDist As Double = Double.MaxValue
        Dim pt1 As CadLib.PointDouble = New CadLib.PointDouble
        ' The centre of the bounding box is the reference point for the distance comparison below.
        pt1.X = (obj.DblMbr.XMax + obj.DblMbr.XMin) / 2
        pt1.Y = (obj.DblMbr.YMin + obj.DblMbr.YMax) / 2
        Dim Axes3 As String = ""
        Dim IsMark As Boolean = False
        For i = 0 To AxesArea.Length - 1
            Axes3 = ""
            Dim Axesi0, Axesi1, Temp As String
            Axesi0 = "" : Axesi1 = "" : Temp = ""
            Dim al As New AxesLineType
            Dim iDist As Double
            AxesObj.GetAxesNum(AxesArea(i).UD, ps, Axesi0, Axesi1, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            al = New AxesLineType
            AxesObj.GetAxesNum(AxesArea(i).LR, ps, Axesi0, Temp, al)
            If al.AxesNum <> "" Then

                iDist = ComponentMath.GetPtToLine(al.pt1, al.pt2, pt1)
                If iDist < MinDist Then MinDist = iDist : IsMark = True
            End If
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            AxesObj.GetArcAxesNum(AxesArea(i).Angle, ps, Axesi0, Axesi1)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""
            AxesObj.GetArcAxesNum(AxesArea(i).Length, ps, Axesi0, Temp)
            If Axesi0 <> "" Then Axes3 = Axes3 & Axesi0 & "×" : Axesi0 = ""

            If IsMark Then
                IsMark = False
                ReturnString = Axes3.Substring(0, Axes3.Length - 1)
                OrderId = GetOrderId(i + 1, Axesi1, Temp)
            End If
        Next

        ' "" when no stage found labels.
        Return ReturnString
    End Function

    ''' <summary>
    ''' Turns a block into paired points for the containment tests. Polylines give their own
    ''' vertices. Arcs and union children give a chord's endpoints plus that chord shifted sideways
    ''' by the arc's sagitta. Ellipses give four corners of a square around their box point. Any
    ''' other block is cast to UnionBlock with CType, which raises InvalidCastException when it is
    ''' not one.
    ''' </summary>
    Private Sub GetObjPs(ByVal obj As CadLib.GraphicsBlock, ByRef ps() As CadLib.PointDouble)
        ' A Nothing block exits before ps is reset, leaving the caller's array as passed; every
        ' caller passes Nothing, so it sees no points.
        If obj Is Nothing Then Exit Sub
        ps = Nothing
        If TypeOf obj Is CadLib.PolyLineBlock Then
            ' The ReDim is replaced at once by the assignment below, so ps ends up as the
            ' polyline's point array with all its vertices.
            ReDim ps(CType(obj, CadLib.PolyLineBlock).ps.Length - 1)
            ps = CType(obj, CadLib.PolyLineBlock).ps
        ElseIf TypeOf obj Is CadLib.ArcBlock Then
            Dim m As CadLib.PointDouble() = New CadLib.PointDouble(1) {}
            ' m(0) and m(1) receive the arc's begin and end points, which become the first pair
            ' (the chord).
            obj.GetBegEndPoint(m(0), m(1))
            ReDim ps(3)
            ps(0) = m(0)
            ps(1) = m(1)
            Dim DistTemp As Double
            ' These steps compute the sagitta: with half chord h and radius r from the box, the
            ' chord lies √(r² − h²) from the centre, and the sagitta is r minus that. Example: r
            ' 10 and chord 12 give h 6, √64 = 8, sagitta 2. If h exceeds r, Math.Sqrt receives a
            ' negative value and returns NaN.
            DistTemp = ComponentMath.CalcDistance(ps(0), ps(1))
            DistTemp = DistTemp / 2
            DistTemp = Math.Sqrt(ComponentMath.GetRadiusByMbr(obj.DblMbr) * ComponentMath.GetRadiusByMbr(obj.DblMbr) - DistTemp * DistTemp)
            DistTemp = ComponentMath.GetRadiusByMbr(obj.DblMbr) - DistTemp
            Dim AngleTemp As Double
            ' The chord direction plus 90 degrees is the perpendicular along which both endpoints
            ' are moved by the sagitta, forming pair (2, 3) parallel to the chord.
            AngleTemp = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90

            ps(2) = ComponentMath.GetExtendPt(ps(0), AngleTemp, DistTemp)
            ps(3) = ComponentMath.GetExtendPt(ps(1), AngleTemp, DistTemp)

        ElseIf TypeOf obj Is CadLib.EllipseBlock Then
            ReDim ps(3)
            Dim TempPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            ' CInt rounds the radius to a whole number, halves to even. Example: radius 7.6 around
            ' (50, 20) gives r 8 and corners (42, 28), (42, 12), (58, 12), (58, 28).
            Dim r As Integer = CInt(ComponentMath.GetRadiusByMbr(obj.DblMbr))
            ps(0).X = TempPt.X - r : ps(0).Y = TempPt.Y + r
            ps(1).X = TempPt.X - r : ps(1).Y = TempPt.Y - r
            ps(2).X = TempPt.X + r : ps(2).Y = TempPt.Y - r
            ps(3).X = TempPt.X + r : ps(3).Y = TempPt.Y + r
        Else
            ' An empty union leaves ps Nothing, which every caller treats as no points.
            If CType(obj, CadLib.UnionBlock).data.Count = 0 Then Exit Sub
            ' Children are indexed from 1 to Count. Each polyline child adds one pair and each
            ' other child two, so the pair layout IsIntAxes depends on is kept.
            For i = 1 To CType(obj, CadLib.UnionBlock).data.Count
                If TypeOf CType(obj, CadLib.UnionBlock).data(i) Is CadLib.PolyLineBlock Then
                    If ps Is Nothing Then
                        ReDim ps(1)
                        ' Only the first two vertices of a polyline child are used, so a child
                        ' with fewer than two raises IndexOutOfRangeException.
                        ps(0) = CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.PolyLineBlock).ps(0)
                        ps(1) = CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.PolyLineBlock).ps(1)
                    Else
                        ' Preserve to Length + 1 adds two slots: 4 points grow to 6, and the new
                        ' pair goes into indices 4 and 5.
                        ReDim Preserve ps(ps.Length + 1)
                        ps(ps.Length - 2) = CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.PolyLineBlock).ps(0)
                        ps(ps.Length - 1) = CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.PolyLineBlock).ps(1)
                    End If


                Else
                    Dim dblps(1) As CadLib.PointDouble
                    ' A non-polyline child is reduced like an arc: GetBegEndPt gives the chord
                    ' ends, and the child's own bounding box gives the radius.
                    ComponentMath.GetBegEndPt(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock), dblps(0), dblps(1))
                    If ps Is Nothing Then
                        ReDim ps(3)
                        ps(0) = dblps(0)
                        ps(1) = dblps(1)
                        Dim DistTemp As Double
                        DistTemp = ComponentMath.CalcDistance(ps(0), ps(1))
                        DistTemp = DistTemp / 2
                        DistTemp = Math.Sqrt(ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock).DblMbr) * ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock).DblMbr) - DistTemp * DistTemp)
                        DistTemp = ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock).DblMbr) - DistTemp
                        Dim AngleTemp As Double
                        AngleTemp = ComponentMath.GetLineAngle(ps(0), ps(1)) + 90

                        ps(2) = ComponentMath.GetExtendPt(ps(0), AngleTemp, DistTemp)
                        ps(3) = ComponentMath.GetExtendPt(ps(1), AngleTemp, DistTemp)

                    Else
                        ' Length + 3 adds four slots: with 2 points present the array grows to 6,
                        ' the chord lands in 2 and 3, and its shifted copy in 4 and 5.
                        ReDim Preserve ps(ps.Length + 3)
                        ps(ps.Length - 4) = dblps(0)
                        ps(ps.Length - 3) = dblps(1)
                        Dim DistTemp As Double
                        DistTemp = ComponentMath.CalcDistance(ps(ps.Length - 4), ps(ps.Length - 3)) / 2
                        DistTemp = Math.Sqrt(ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock).DblMbr) * ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock).DblMbr) - DistTemp * DistTemp)
                        DistTemp = ComponentMath.GetRadiusByMbr(CType(CType(obj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock).DblMbr) - DistTemp
                        Dim AngleTemp As Double
                        AngleTemp = ComponentMath.GetLineAngle(ps(ps.Length - 4), ps(ps.Length - 3)) + 90

                        ps(ps.Length - 2) = ComponentMath.GetExtendPt(ps(ps.Length - 4), AngleTemp, DistTemp)
                        ps(ps.Length - 1) = ComponentMath.GetExtendPt(ps(ps.Length - 3), AngleTemp, DistTemp)
                    End If
                End If
            Next
        End If

    End Sub

End Class
