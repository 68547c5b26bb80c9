' Derives component sizes and vertical extents for drawing records. Most helpers turn a record or
' type code into a pub id and graphic type through DBOperationClass, fetch that component's
' integer size array, and pick the element or elements in which that graphic type stores the
' wanted measure. Graphic types that ZDYAreaClass.IsZDYArea accepts take their sizes from
' ZDYAreaClass instead. The height routines take a top height from another class and subtract a
' thickness from this class, or fall back to the linked wall's heights when a stored elevation is
' not numeric. The geometry routines build closed point outlines, where the last point repeats the
' first, for girders and poles, and all members are shared with no state kept between calls.
Imports CadLib
Imports GraphicsMathLib
Public Class GraphySizeClass

    ''' <summary>
    ''' The top height comes from DBOperationClass.GetCptUpHeight, and the bottom is that value
    ''' minus the girder height for the record's type. For example, a top of 3000 with a type height
    ''' of 500 gives a bottom of 2500. When GetGirderHeightBytype returns 0 for an unsized or
    ''' unlisted type, the bottom equals the top.
    ''' </summary>
    Public Shared Sub GetGirderUDHeight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer) '得到梁居二间的高度
        Dim giRec As New CadLib.GraphyRec
        Dim CptHeight As Integer = 0                      '构件高度
        upHeight = DBOperationClass.GetCptUpHeight(CadObj, fno, fid, floorHeight)
        ' The record is read after the top height is fetched, and only its type is used.
        CadObj.GetRecByfid(fno, fid, giRec)
        CptHeight = GetGirderHeightBytype(giRec.type)
        dowHeight = upHeight - CptHeight
    End Sub
    ''' <summary>
    ''' Resolves the top and bottom elevations of decoration record fno/fid, which is attached to
    ''' wall wfno/wfid. The sign of the record's type decides whether property lookups use the type
    ''' itself (positive) or an id found under the wall floor's paper (zero or negative). cpt_1 = 1
    ''' chooses the stored instance properties over the tup and mId strings from GetPorperParam. Any
    ''' value that is not numeric falls back to the wall's own top or bottom height, so up and down
    ''' are decided independently.
    ''' </summary>
    Public Shared Sub GetIntOutDecoUDheight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer, _
                                     ByVal floorHeight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)         '取专业里内于墙面饰，外墙面装饰
        Dim cpt_1 As Integer = 0        '构件序号
        Dim tup As String = ""
        Dim cId As String = ""
        Dim mId As String = ""
        Dim cpt_h As String = ""
        Dim GraphyRec As New GraphyRec
        Dim pubPaperId As Integer
        ' When the parameters cannot be read, the outputs keep the values the caller passed in.
        If UpDownHeightClass.GetPorperParam(CadObj, fno, fid, cpt_1, tup, cId, mId) = False Then Exit Sub
        Call CadObj.GetRecByfid(fno, fid, GraphyRec)
        ' The paper id comes from the wall's floor wfno, not from the decoration's fno.
        pubPaperId = LayerObjectClass.GetPaperIdByFno(wfno)
        If GraphyRec.type > 0 Then      '按设定的标高墙面或是层高
            If cpt_1 = 1 Then
                ' Property values come back as strings, and IsNumeric guards the CInt conversion.
                ' CInt rounds a fractional value to the nearest integer, with halves going to the
                ' even neighbour, so "2800.5" becomes 2800.
                cpt_h = DBOperationClass.GetInsProperPapram(GraphyRec.type, "楼层 顶标高(mm)")
                If IsNumeric(cpt_h) = False Then
                    upHeight = UpDownHeightClass.GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = CInt(DBOperationClass.GetInsProperPapram(GraphyRec.type, "楼层 顶标高(mm)"))
                End If
                cpt_h = DBOperationClass.GetInsProperPapram(GraphyRec.type, "楼层 底标高(mm)")
                If IsNumeric(cpt_h) = False Then
                    dowHeight = UpDownHeightClass.GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = CInt(cpt_h)
                End If
            Else
                ' tup supplies the top and mId the bottom. For example, tup = "2800" with a
                ' non-numeric mId gives upHeight 2800 and takes dowHeight from GetWallDowHeight.
                If IsNumeric(tup) = False Then
                    upHeight = UpDownHeightClass.GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = CInt(tup)
                End If
                If IsNumeric(mId) = False Then
                    dowHeight = UpDownHeightClass.GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = CInt(mId)
                End If
            End If
        Else
            If cpt_1 = 1 Then       '按墙面生取高度
                ' Type 0 also reaches this branch and looks up Math.Abs(0) = 0. A CptId of 0 hands
                ' both heights to GetWallUDHeight in one call.
                Dim CptId As Integer = DBOperationClass.GetId(pubPaperId, Math.Abs(GraphyRec.type))
                If CptId = 0 Then
                    UpDownHeightClass.GetWallUDHeight(CadObj, wfno, wfid, floorHeight, upHeight, dowHeight)
                Else
                    cpt_h = DBOperationClass.GetInsProperPapram(CptId, "楼层 顶标高(mm)")
                    If IsNumeric(cpt_h) = False Then
                        upHeight = UpDownHeightClass.GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                    Else
                        upHeight = CInt(DBOperationClass.GetInsProperPapram(CptId, "楼层 顶标高(mm)"))
                    End If
                    cpt_h = DBOperationClass.GetInsProperPapram(CptId, "楼层 底标高(mm)")
                    If IsNumeric(cpt_h) = False Then
                        dowHeight = UpDownHeightClass.GetWallDowHeight(CadObj, wfno, wfid)
                    Else
                        dowHeight = CInt(cpt_h)
                    End If
                End If
            Else                    '生成输入标高
                If IsNumeric(tup) = False Then
                    upHeight = UpDownHeightClass.GetWallUpHeight(CadObj, wfno, wfid, floorHeight)
                Else
                    upHeight = CInt(tup)
                End If
                If IsNumeric(mId) = False Then
                    dowHeight = UpDownHeightClass.GetWallDowHeight(CadObj, wfno, wfid)
                Else
                    dowHeight = CInt(mId)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The top height depends on the board's status. When Getlay_cpt_itemIds reports a nonzero
    ''' layCptItemIds, GetCPTBoardUpHeight is asked at the origin point of the board's bounding
    ''' rectangle; otherwise GetCptUpHeight supplies it. The bottom is the top minus the thickness
    ''' from GetPly, e.g. 3000 - 120 = 2880, and an unsized type gives thickness 0, so the bottom
    ''' equals the top. If the status cannot be decoded, both outputs are left unchanged.
    ''' </summary>
    Public Shared Sub GetBoardUDheight(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal floorheight As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        Dim bdRec As New CadLib.GraphyRec
        ' GetObjValue fills bdRec and returns the block whose DblMbr gives the point used below.
        Dim bdObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, bdRec)
        Dim layCptItem As Integer = 0
        Dim layCptId As Integer = 0
        Dim CptPly As Integer
        Dim ItemIds As Integer = 0
        Dim layCptItemIds As Integer = 0
        If LayParamClass.Getlay_cpt_itemIds(bdRec.status, layCptItem, layCptId, layCptItemIds, ItemIds) = False Then
            Exit Sub
        End If
        If layCptItemIds <> 0 Then
            Dim bdPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(bdObj.DblMbr)
            upheight = CInt(UpDownHeightClass.GetCPTBoardUpHeight(CadObj, fno, fid, bdPt, floorheight))
        Else
            upheight = UpDownHeightClass.GetCptUpHeight(CadObj, fno, fid, floorheight)
        End If
        CptPly = GetPly(bdRec.type)
        downHeight = upheight - CptPly
    End Sub

    ''' <summary>
    ''' Builds two point sets for a girder drawn along pt1-pt2: the centre line as two points and a
    ''' closed five-point outline. Two copies of the segment are passed to MoveByCross with +width
    ''' and -width. The outline visits the first copy forward, then the second copy backward, and
    ''' repeats its first point to close the loop.
    ''' </summary>
    Public Shared Sub GetGirderPs(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal width As Integer, ByRef MidGirderPs() As CadLib.PointDouble, ByRef FillGirderPs() As CadLib.PointDouble)
        ReDim MidGirderPs(1)
        ReDim FillGirderPs(4)
        MidGirderPs(0) = pt1
        MidGirderPs(1) = pt2
        Dim Pts1(1) As CadLib.PointDouble
        Dim Pts2(1) As CadLib.PointDouble
        Pts1(0) = pt1
        Pts1(1) = pt2
        Pts2(0) = pt1
        Pts2(1) = pt2

        CadLib.MathClass.MoveByCross(Pts1(0), Pts1(1), width)
        CadLib.MathClass.MoveByCross(Pts2(0), Pts2(1), -width)
        FillGirderPs(0) = Pts1(0)
        FillGirderPs(1) = Pts1(1)
        FillGirderPs(2) = Pts2(1)
        FillGirderPs(3) = Pts2(0)
        FillGirderPs(4) = Pts1(0)
    End Sub
    ''' <summary>
    ''' Resolves the type code to its pub id and graphic type, then delegates to the two-argument
    ''' overload.
    ''' </summary>
    Public Shared Function GetYXWidth(ByVal type As Integer) As Integer                 '主要用于窗子
        Dim graphyType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
        Dim pubId As Integer = DBOperationClass.GetPubId(type)
        Return GetYXWidth(pubId, graphyType)
    End Function
    Public Shared Function GetYXHeight(ByVal type As Integer) As Integer                 '主要用于窗子
        Dim graphyType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
        Dim pubId As Integer = DBOperationClass.GetPubId(type)
        Return GetYXHeight(pubId, graphyType)
    End Function
    ''' <summary>
    ''' For graphic types that IsZDYArea accepts, the width is the sum of the two widths
    ''' GetZDYAreaWidth returns, e.g. 600 + 300 = 900. Otherwise it is element 0 of the size array
    ''' keyed by pubid.
    ''' </summary>
    Public Shared Function GetYXWidth(ByVal pubid As Integer, ByVal graphytype As Integer) As Integer
        If ZDYAreaClass.IsZDYArea(graphytype) Then                                 '自定义区域，
            Dim FWidth As Double = 0
            Dim DWidth As Double = 0
            ZDYAreaClass.GetZDYAreaWidth(pubid, FWidth, DWidth)
            Return CInt(FWidth + DWidth)
        Else
            Dim sizeArray() As Integer = Nothing
            DBOperationClass.GetMapInfoById(pubid, sizeArray)
            Return sizeArray(0)
        End If
    End Function
    ''' <summary>
    ''' Uses the same split as GetYXWidth: GetZDYAreaHeight for those graphic types, otherwise
    ''' element 1 of the size array, so that array needs at least two entries.
    ''' </summary>
    Public Shared Function GetYXHeight(ByVal pubid As Integer, ByVal graphytype As Integer) As Integer
        If ZDYAreaClass.IsZDYArea(graphytype) Then                                 '自定义区域，
            Return CInt(ZDYAreaClass.GetZDYAreaHeight(pubid))
        Else
            Dim sizeArray() As Integer = Nothing
            DBOperationClass.GetMapInfoById(pubid, sizeArray)
            Return sizeArray(1)
        End If
    End Function
    ''' <summary>
    ''' Returns 0 when the pubid has no size array, and this check runs before the graphic type is
    ''' looked at, so even types above 1000 need a size array. Only types above 1000 read the width
    ''' from ZDYAreaClass; every listed fixed type and the default case take element 0.
    ''' </summary>
    Public Shared Function GetGirderWidth(ByVal pubid As Integer, ByVal graphytype As Integer) As Integer      '取梁子宽度
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, sizeArray)
        If sizeArray Is Nothing Then
            Return 0
        End If
        Select Case graphytype
            Case 16, 17, 18, 19, 20, 53, 55, 91     '这个部分都是固定宽与高
                Return sizeArray(0)
            Case 42  '过梁-圆拱形状
                Return sizeArray(0)
            Case Is > 1000       '前1000号是固定的宽长方式，后面是自定义的左右式
                Return CInt(ZDYAreaClass.GetZDYAreaWidth(pubid))
            Case Else       '其它的都是宽，高
                Return sizeArray(0)
        End Select
    End Function

    ''' <summary>
    ''' This overload looks up the graphic type from pubid first.
    ''' </summary>
    Public Shared Function GetGirderWidth(ByVal pubid As Integer) As Integer
        Dim graphyType As Integer = DBOperationClass.GetGraphytype(pubid)
        Return GetGirderWidth(pubid, graphyType)
    End Function

    ''' <summary>
    ''' The width is element 0 of the size array keyed by pubid, or 0 when there is none.
    ''' </summary>
    Public Shared Function GetQFGWidth(ByVal pubid As Integer, ByVal graphytype As Integer) As Integer      '取油烟道宽度
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, sizeArray)
        If sizeArray Is Nothing Then
            Return 0
        End If
        Return sizeArray(0)
    End Function

    ''' <summary>
    ''' Uses the size array keyed by the type code, not by the pub id. Graphic types 16, 17, 55, 91,
    ''' 121 and 122 store the height in element 1, types 18, 19 and 20 store it in element 0, and
    ''' every other type yields 0. For a size array (240, 500), a type-16 girder gives 500 and a
    ''' type-18 one gives 240.
    ''' </summary>
    Public Shared Function GetGirderHeightBytype(ByVal type As Integer) As Integer    '取代码为type的高度
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, sizeArray)
        If sizeArray Is Nothing Then
            Return 0
        End If
        Dim graphyType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
        Select Case graphyType
            Case 16, 17, 55, 91, 121, 122                                           '用高度
                Return sizeArray(1)
            Case 18, 19, 20                                                         '用宽度
                Return sizeArray(0)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' This is the type-code counterpart of GetGirderWidth. The size array comes from
    ''' GetMapInfoSize, while the graphic type, and the width of types above 1000, come through the
    ''' pub id.
    ''' </summary>
    Public Shared Function GetGirderWidthBytype(ByVal type As Integer) As Integer
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, sizeArray)
        Dim pubId As Integer = DBOperationClass.GetPubId(type)
        If sizeArray Is Nothing Then
            Return 0
        End If

        Dim graphyType As Integer = DBOperationClass.GetGraphytype(pubId)
        Select Case graphyType
            Case 16, 17, 18, 19, 20, 53, 55, 91
                Return sizeArray(0)

            Case 42  '过梁-圆拱形状
                Return sizeArray(0)
            Case Is > 1000       '前1000号是固定的方式，后面是自定义的
                Return CInt(ZDYAreaClass.GetZDYAreaWidth(pubId))
            Case Else
                Return sizeArray(0)
        End Select
    End Function

    ''' <summary>
    ''' Returns element 0 of the size array keyed by the type's pub id.
    ''' </summary>
    Public Shared Function GetMTJPly(ByVal type As Integer) As Integer                          '门头线专用GetBoardPly函数
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), sizeArray)
        Return sizeArray(0)
    End Function

    ''' <summary>
    ''' Only graphic type 42 yields a value, namely element 1 of the type's size array. All other
    ''' types, and a missing array, give 0.
    ''' </summary>
    Public Shared Function GetJCLHeightBytype(ByVal type As Integer) As Integer    '取代码为type的阶层线高
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, sizeArray)
        If sizeArray Is Nothing Then
            Return 0
        End If

        Dim graphyType As Integer = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
        Select Case graphyType
            Case 42                                           '用高度
                Return sizeArray(1)

        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Fills PolePs with a closed outline for a pole of the given graphic type centred on CenterPt
    ''' and rotates each point by Angle about CenterPt. When jxAng is not -1, each point is then
    ''' passed through GetJXPt against a line running from CenterPt 1000 units along jxAng. A
    ''' missing size array or an unlisted graphic type exits before any assignment, so PolePs keeps
    ''' whatever the caller passed.
    ''' </summary>
    Public Shared Sub GetPolePs(ByVal CenterPt As CadLib.PointDouble, ByVal Angle As Double, ByRef PolePs() As CadLib.PointDouble, ByVal pubid As Integer, ByVal graphyType As Integer, ByVal jxAng As Double)
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, sizeArray)
        If sizeArray Is Nothing Then
            Exit Sub
        End If
        Select Case graphyType
            Case 1, 6, 79, 92       '柱子
                ' Builds a rectangle s0 wide and s1 high centred on the point. The / operator
                ' divides in Double, so odd sizes keep their half unit. With (400, 600) at the
                ' origin, the corners are (-200,-300), (200,-300), (200,300), (-200,300) and back
                ' to the first.
                ReDim PolePs(4)
                PolePs(0).X = CenterPt.X - (sizeArray(0) / 2)
                PolePs(0).Y = CenterPt.Y - (sizeArray(1) / 2)

                PolePs(1).X = CenterPt.X + (sizeArray(0) / 2)
                PolePs(1).Y = CenterPt.Y - (sizeArray(1) / 2)
                PolePs(2).X = CenterPt.X + (sizeArray(0) / 2)
                PolePs(2).Y = CenterPt.Y + (sizeArray(1) / 2)

                PolePs(3).X = CenterPt.X - (sizeArray(0) / 2)
                PolePs(3).Y = CenterPt.Y + (sizeArray(1) / 2)
                PolePs(4) = PolePs(0)
            Case 3, 73, 81, 94       '1字形
                ' The main band is s0+s1+s2 wide and s3 high, centred vertically on the point,
                ' with a tab s1 wide, centred horizontally, standing s4 below the bottom edge.
                ' With (100, 200, 100, 300, 50) at the origin, the points are (-200,-150),
                ' (-100,-150), (-100,-200), (100,-200), (100,-150), (200,-150), (200,150),
                ' (-200,150), then closed. The size array needs at least five entries.
                ReDim PolePs(8)
                PolePs(0).X = CenterPt.X - sizeArray(0) - (sizeArray(1) / 2)
                PolePs(0).Y = CenterPt.Y - sizeArray(3) / 2
                PolePs(1).X = PolePs(0).X + sizeArray(0)
                PolePs(1).Y = PolePs(0).Y
                PolePs(2).X = PolePs(1).X
                PolePs(2).Y = PolePs(1).Y - sizeArray(4)
                PolePs(3).X = PolePs(2).X + sizeArray(1)
                PolePs(3).Y = PolePs(2).Y
                PolePs(4).X = PolePs(3).X
                PolePs(4).Y = PolePs(3).Y + sizeArray(4)
                PolePs(5).X = PolePs(4).X + sizeArray(2)
                PolePs(5).Y = PolePs(4).Y
                PolePs(6).X = PolePs(5).X
                PolePs(6).Y = PolePs(5).Y + sizeArray(3)
                PolePs(7).X = PolePs(6).X - sizeArray(0) - sizeArray(1) - sizeArray(2)
                PolePs(7).Y = PolePs(6).Y
                PolePs(8) = PolePs(0)

            Case 4, 74, 82, 95       ''凹字
                ' The band is s0+s1+s2 wide and s4 high, centred vertically. Its middle s1-wide
                ' segment is pushed out s3 below the bottom edge and s5 above the top edge. Point
                ' 11 lands back on point 0's x, so the closing segment is the left edge. The size
                ' array needs six entries.
                ReDim PolePs(12)
                PolePs(0).X = CenterPt.X - sizeArray(0) - (sizeArray(1) / 2)
                PolePs(0).Y = CenterPt.Y - sizeArray(4) / 2
                PolePs(1).X = PolePs(0).X + sizeArray(0)
                PolePs(1).Y = PolePs(0).Y

                PolePs(2).X = PolePs(1).X
                PolePs(2).Y = PolePs(1).Y - sizeArray(3)
                PolePs(3).X = PolePs(2).X + sizeArray(1)
                PolePs(3).Y = PolePs(2).Y
                PolePs(4).X = PolePs(3).X
                PolePs(4).Y = PolePs(3).Y + sizeArray(3)
                PolePs(5).X = PolePs(4).X + sizeArray(2)
                PolePs(5).Y = PolePs(4).Y
                PolePs(6).X = PolePs(5).X
                PolePs(6).Y = PolePs(5).Y + sizeArray(4)
                PolePs(7).X = PolePs(6).X - sizeArray(2)
                PolePs(7).Y = PolePs(6).Y
                PolePs(8).X = PolePs(7).X
                PolePs(8).Y = PolePs(7).Y + sizeArray(5)
                PolePs(9).X = PolePs(8).X - sizeArray(1)
                PolePs(9).Y = PolePs(8).Y
                PolePs(10).X = PolePs(9).X
                PolePs(10).Y = PolePs(9).Y - sizeArray(5)
                PolePs(11).X = PolePs(10).X - sizeArray(0)
                PolePs(11).Y = PolePs(10).Y
                PolePs(12) = PolePs(0)

            Case 5, 75, 83, 96       'L形=-中间宽0
                ' Builds an L outline: a bottom band s0+s1 wide and s2 high, plus an upright s0
                ' wide over its left part rising s3 above the band. Only the s0 part is centred
                ' horizontally on the point, and the band is centred vertically.
                ReDim PolePs(6)
                PolePs(0).X = CenterPt.X - (sizeArray(0) / 2)
                PolePs(0).Y = CenterPt.Y - sizeArray(2) / 2
                PolePs(1).X = PolePs(0).X + sizeArray(0) + sizeArray(1)
                PolePs(1).Y = PolePs(0).Y
                PolePs(2).X = PolePs(1).X
                PolePs(2).Y = PolePs(1).Y + sizeArray(2)
                PolePs(3).X = PolePs(2).X - sizeArray(1)
                PolePs(3).Y = PolePs(2).Y
                PolePs(4).X = PolePs(3).X
                PolePs(4).Y = PolePs(3).Y + sizeArray(3)
                PolePs(5).X = PolePs(4).X - sizeArray(0)
                PolePs(5).Y = PolePs(4).Y
                PolePs(6) = PolePs(0)

            Case Else
                Exit Sub
        End Select
        ' Rotation runs over every outline point, including the repeated closing one, so the loop
        ' stays closed.
        Dim i As Integer = 0
        For i = 0 To PolePs.Length - 1
            ComponentMath.RotatePoint(PolePs(i), Angle, CenterPt)
        Next
        ' A value of -1 skips this step. extPt only fixes the direction of the line that GetJXPt
        ' uses.
        If jxAng <> -1 Then      '解析绘制
            Dim extPt As CadLib.PointDouble = ComponentMath.GetExtendPt(CenterPt, jxAng, 1000)
            Dim i1 As Integer = 0
            For i1 = 0 To PolePs.Length - 1
                PolePs(i1) = ComponentMath.GetJXPt(CenterPt, extPt, PolePs(i1))
            Next
        End If
    End Sub
    ''' <summary>
    ''' The thickness is element 0 of the size array keyed by the type code, or 0 when there is
    ''' none. GetBoardUDheight subtracts it from the top height.
    ''' </summary>
    Public Shared Function GetPly(ByVal boardtype As Integer) As Integer
        Dim siozeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(boardtype, siozeArray)
        If siozeArray Is Nothing Then
            Return 0
        End If
        Return siozeArray(0)
    End Function
    ''' <summary>
    ''' Performs the same lookup as GetPly.
    ''' </summary>
    Public Shared Function GetBoardPly(ByVal type As Integer) As Integer
        Dim siozeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, siozeArray)
        If siozeArray Is Nothing Then
            Return 0
        End If
        Return siozeArray(0)
    End Function
    ''' <summary>
    ''' Returns element 0 of the size array keyed by the type's pub id, or 0 when there is none.
    ''' </summary>
    Public Shared Function GetDoorWidth(ByVal type As Integer) As Integer
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), sizeArray)
        If sizeArray Is Nothing Then
            Return 0
        End If
        Return sizeArray(0)
    End Function
    ''' <summary>
    ''' Only the height from GetMCDWH is returned, so a one-element size array gives 0.
    ''' </summary>
    Public Shared Function GetMCDHeight(ByVal type As Integer) As Integer               '取面磁地高
        Dim width As Integer = 0
        Dim height As Integer = 0
        Dim height1 As Integer = 0
        GetMCDWH(type, width, height, height1)
        Return height
    End Function
    ''' <summary>
    ''' A one-element size array supplies the height itself; longer arrays give element 1. For
    ''' example, (300) gives 300 and (300, 400) gives 400.
    ''' </summary>
    Public Shared Function GetQFGHeight(ByVal type As Integer) As Integer
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, sizeArray)
        If sizeArray Is Nothing Then
            Return 0
        End If
        If sizeArray.Length = 1 Then
            Return sizeArray(0)
        Else
            Return sizeArray(1)
        End If
    End Function
    ''' <summary>
    ''' Reads the record's type and then applies the same rules as the type-code overload below. A
    ''' missing array and a zero first element both return 0.
    ''' </summary>
    Public Shared Function GetWallWidth(ByVal CadObj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim wallRec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, wallRec)
        Dim walltype As Integer = DBOperationClass.GetGraphytypeByType(wallRec.type)
        If ZDYAreaClass.IsZDYArea(walltype) Then                                    '自定义区域，
            Return CInt(ZDYAreaClass.GetZDYAreaWidth(DBOperationClass.GetPubId(wallRec.type)))
        Else
            Dim wallsize() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(wallRec.type, wallsize)
            If wallsize Is Nothing OrElse wallsize(0) = 0 Then
                Return 0
            End If
            Return wallsize(0)
        End If
    End Function
    ''' <summary>
    ''' Works from a type code alone: ZDYAreaClass for types that IsZDYArea accepts, otherwise
    ''' element 0 of the type's size array.
    ''' </summary>
    Public Shared Function GetWallWidth(ByVal type As Integer) As Integer
        Dim walltype As Integer = DBOperationClass.GetGraphytypeByType(type)
        If ZDYAreaClass.IsZDYArea(walltype) Then                                    '自定义区域，
            Return CInt(ZDYAreaClass.GetZDYAreaWidth(DBOperationClass.GetPubId(type)))
        Else
            Dim wallsize() As Integer = Nothing
            DBOperationClass.GetMapInfoSize(type, wallsize)
            If wallsize Is Nothing OrElse wallsize(0) = 0 Then
                Return 0
            End If
            Return wallsize(0)
        End If
    End Function
    ''' <summary>
    ''' Returns element 0 of the size array keyed by pubid, or 0 when there is none.
    ''' </summary>
    Public Shared Function GetHJDWidth(ByVal pubid As Integer) As Integer
        Dim hjdwidthAry() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, hjdwidthAry)
        If hjdwidthAry Is Nothing Then
            Return 0
        End If
        Return hjdwidthAry(0)
    End Function
    ''' <summary>
    ''' Graphic type 19 takes the width of the linked wall wfno/wfid and returns 0 when either is 0.
    ''' Type 53 takes element 0 of the record's size array. Every other type gives 0.
    ''' </summary>
    Public Shared Function GetFLWidth(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer) As Integer        '防裂宽度
        Dim Rec As New CadLib.GraphyRec
        cadobj.GetRecByfid(fno, fid, Rec)
        Select Case DBOperationClass.GetGraphytypeByType(Rec.type)
            Case 19                                 '窗台防裂
                If wfno = 0 OrElse wfid = 0 Then                    '没有定位窗子情况
                    Return 0
                Else
                    Return GetWallWidth(cadobj, wfno, wfid)
                End If
            Case 53                                 '韩国的檐口防裂
                Dim upheight As Integer = 0
                Dim dhwidth() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(Rec.type, dhwidth)
                Return dhwidth(0)
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Only graphic type 18 has a width here, taken from the linked wall; a zero wfno or wfid gives
    ''' 0.
    ''' </summary>
    Public Shared Function GetQLWidth(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer) As Integer        '青砖宽度
        Dim Rec As New CadLib.GraphyRec
        cadobj.GetRecByfid(fno, fid, Rec)
        Select Case DBOperationClass.GetGraphytypeByType(Rec.type)
            Case 18                                 '青砖条
                If wfno = 0 OrElse wfid = 0 Then                    '没有定位窗子情况
                    Return 0
                Else
                    Return GetWallWidth(cadobj, wfno, wfid)
                End If
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' All three outputs are cleared first, so a missing size array leaves zeros. Arrays of one to
    ''' three entries map in order to width, height and height1. Longer arrays are read at positions
    ''' chosen by graphic type, and a long array of an unlisted type leaves all three at 0. For
    ''' graphic type 123 with (1000, 500, 300, 200), the width is 1000 + 500 = 1500 and the height
    ''' is 300 + 200 = 500.
    ''' </summary>
    Public Shared Sub GetMCDWH(ByVal type As Integer, ByRef width As Integer, ByRef height As Integer, Optional ByRef height1 As Integer = 0)
        width = 0
        height = 0					'高度
        height1 = 0					'高度
        Dim sizeArray() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, sizeArray)
        If sizeArray Is Nothing Then
            Exit Sub
        End If
        '对于没有定义签的部分用下面定义
        If sizeArray.Length = 1 Then
            width = sizeArray(0)
        ElseIf sizeArray.Length = 2 Then
            width = sizeArray(0)
            height = sizeArray(1)
        ElseIf sizeArray.Length = 3 Then
            width = sizeArray(0)
            height = sizeArray(1)
            height1 = sizeArray(2)
        Else                '长，高，宽，【长，高，高，宽】 '对于特殊的标注模式  
            ' Types that read positions 5 to 7 need arrays at least that long.
            Select Case DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
                Case 46     '凸形
                    width = sizeArray(0)
                    height = sizeArray(6)
                Case 47     '凸形
                    width = sizeArray(0)
                    height = sizeArray(6)
                Case 58    '圆拱门
                    width = sizeArray(0)
                    height = sizeArray(6)
                Case 59    '圆拱门
                    width = sizeArray(0)
                    height = sizeArray(6)
                Case 60 '凸形
                    width = sizeArray(1)
                    height = sizeArray(5)
                Case 61 '凹形
                    width = sizeArray(1)
                    height = sizeArray(6)
                Case 62 '凹形
                    width = sizeArray(1)
                    height = sizeArray(6)
                Case 63 '凹形
                    width = sizeArray(1)
                    height = sizeArray(7)
                Case 84 '窗台石
                    width = sizeArray(0)
                    height = sizeArray(1)
                    height1 = sizeArray(3)
                Case 123 '阳台1型
                    width = sizeArray(0) + sizeArray(1)
                    height = sizeArray(2) + sizeArray(3)
                Case 124 '阳台2型
                    width = sizeArray(0) + sizeArray(1) + sizeArray(2)
                    height = sizeArray(3) + sizeArray(4)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Only graphic type 20 has a width, taken from the linked wall; a zero wfno or wfid gives 0.
    ''' </summary>
    Public Shared Function GetGLWidth(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer) As Integer        '格栅宽度
        Dim Rec As New CadLib.GraphyRec
        cadobj.GetRecByfid(fno, fid, Rec)
        Select Case DBOperationClass.GetGraphytypeByType(Rec.type)
            Case 20
                If wfno = 0 OrElse wfid = 0 Then                    '没有定位窗子情况
                    Return 0
                Else
                    Return GetWallWidth(cadobj, wfno, wfid)
                End If
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Graphic type 100 takes the linked wall's width, or 0 when wfno or wfid is 0. Type 49 returns
    ''' element 0 of the record's size array. All other types give 0.
    ''' </summary>
    Public Shared Function GetCTWidth(ByVal cadobj As CadLib.CadCore, ByVal fno As Integer, ByVal fid As Integer, ByVal wfno As Integer, ByVal wfid As Integer) As Integer        '楼层层踢长度
        Dim Rec As New CadLib.GraphyRec
        cadobj.GetRecByfid(fno, fid, Rec)
        Select Case DBOperationClass.GetGraphytypeByType(Rec.type)
            Case 100                                 '按链接墙确认
                If wfno = 0 OrElse wfid = 0 Then                    '没有定位窗子情况
                    Return 0
                Else
                    Return GetWallWidth(cadobj, wfno, wfid)
                End If
            Case 49                                 '得到厕所操作台宽度
                Dim Height As Integer = 0
                Dim DHWidth() As Integer = Nothing
                DBOperationClass.GetMapInfoSize(Rec.type, DHWidth)
                Return DHWidth(0)
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' For graphic type 45, the height is the sum of elements 4 to 6, e.g. 100 + 200 + 300 = 600.
    ''' Any other type takes the last element of the array keyed by pubid.
    ''' </summary>
    Public Shared Function GetDLJCHeight(ByVal pubid As Integer) As Integer
        Dim hjdwidthAry() As Integer = Nothing
        DBOperationClass.GetMapInfoById(pubid, hjdwidthAry)
        If hjdwidthAry Is Nothing Then
            Return 0
        Else
            Dim Graphytype As Integer = DBOperationClass.GetGraphytype(pubid)            '扭转角的总高度
            If Graphytype = 45 Then
                Return hjdwidthAry(4) + hjdwidthAry(5) + hjdwidthAry(6)
            End If
            Return hjdwidthAry(hjdwidthAry.Length - 1)
        End If

    End Function
    ''' <summary>
    ''' The height is element 2 plus element 3 of the type's size array, so the array needs at least
    ''' four entries; no array gives 0.
    ''' </summary>
    Public Shared Function GetJSJHeight(ByVal type As Integer) As Integer
        Dim hjdwidthAry() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, hjdwidthAry)
        If hjdwidthAry Is Nothing Then
            Return 0
        End If
        Return hjdwidthAry(2) + hjdwidthAry(3)
    End Function
End Class
