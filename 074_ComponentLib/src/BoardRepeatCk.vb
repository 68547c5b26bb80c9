' Finds flat boards on a floor that overlap another flat board both in plan and in elevation, and
' reports each one as a CheckText. Check resolves the floor's axis and board papers, derives the
' layer numbers and stores the floor, then calls GetRepeatComFids. That method depends on these
' fields, so it must run after Check, with CadObj already set. Each board's elevation span comes
' from GetBoardUDheight and is compared with IsCross. Plan overlap is measured by overlaying the
' two geometries.
Imports CadLib
Imports Func

Public Class BoardRepeatCk
    Inherits BaseCheck
    ''' <summary>
    ''' Layer holding the board geometry on the floor's board paper.
    ''' </summary>
    Private BFno As Integer
    ''' <summary>
    ''' Companion layer whose record with the same fid supplies the board's type for naming.
    ''' </summary>
    Private BFFno As Integer         '板
    Private floornum As Integer
    Public Sub New()

    End Sub
    Public Overloads Sub Check(floorNum As Integer, ByRef checkTexts As Collection)
        If checkTexts Is Nothing Then
            Return
        End If
        ' Axis labels come from the axis paper, while board geometry comes from the board/stair
        ' paper of the same floor.
        Dim paperid As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("轴网"), floorNum)
        Dim boardpaperid As Integer = PaperClass.GetPaperId(PaperClass.GetPaperType("板,楼梯"), floorNum)
        Axisobj.Init(CadObj, paperid)
        BFno = GetRealCNO(boardpaperid, BoardClass.PBCNO)
        BFFno = GetRealCNO(boardpaperid, BoardClass.PBFCNO)
        Me.floornum = floorNum
        GetRepeatComFids(checkTexts)  '得到重叠板被捕捉的fid
    End Sub
    ''' <summary>
    ''' Each matching board adds one entry with its axis location, its name and BFno/fid. The
    ''' overlap ratio is taken against the current board's own area, so a pair can give one entry or
    ''' two. For example, a small board lying inside a large one may be the only one reported.
    ''' </summary>
    Public Sub GetRepeatComFids(ByRef CheckTexts As Collection)
        If CheckTexts Is Nothing Then Exit Sub
        If CadObj Is Nothing Then Exit Sub
        Dim fids() As Integer = Nothing
        CadObj.GetAllObjs(BFno, fids)
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then Exit Sub
        Dim fid As Integer
        For fid = 0 To fids.Length - 1
            Dim isSearch As Boolean = False
            ' A factor 1/cos(angle) more than 0.001 away from 1 means an incline above about 2.6
            ' degrees. Such boards are skipped.
            Dim xs As Double = GetBoardXs(BFno, fids(fid))
            If Math.Abs(xs - 1) > 0.001 Then
                Continue For
            End If
            isSearch = IsHaveOther(fids(fid))
            If isSearch = True Then
                Dim unionBlockobj As GraphicsBlock = Nothing
                unionBlockobj = CadObj.GetObjValue(BFno, fids(fid))
                Dim checktext As CheckText
                Dim record As New GraphyRec
                CadObj.GetRecByfid(BFFno, fids(fid), record)
                checktext.str = Axisobj.GetDoorAxesNum(unionBlockobj, 0) & "名称：" & GetNameByType(record.type) & "板重叠"
                checktext.fid = fids(fid)
                checktext.fno = BFno
                CheckTexts.Add(checktext)
            End If
        Next
    End Sub

    '标注fno图层实例上下方向是否有实例相交，交叉面积比例大于1/3
    Public Function IsHaveOther(fid As Integer) As Boolean
        ' Only UnionBlock geometry with non-zero area is tested, because that area is the
        ' denominator of the overlap ratio.
        Dim mainArea As Double
        Dim upHeight1, downHeight1 As Integer
        GetBoardUDheight(BFno, fid, Me.floornum, upHeight1, downHeight1)
        Dim objBlock As GraphicsBlock
        If CadObj Is Nothing Then Return False
        objBlock = CadObj.GetObjValue(BFno, fid)
        If TypeOf objBlock Is UnionBlock Then
            mainArea = objBlock.CalcArea
            If mainArea = 0 Then Return False
        Else
            Return False
        End If
        Dim objMBR As New MBRVar
        LayerObjectClass.GetMbrValue(objBlock, objMBR)
        Dim fids() As Integer = Nothing

        ' Candidates are same-layer objects inside the bounding box. A result of one object or
        ' fewer holds at most this board.
        CadObj.GetLayerObj(BFno, objMBR.XMin, objMBR.YMin, objMBR.XMax, objMBR.YMax, fids, True)
        If fids Is Nothing Then Return False
        If (fids.Length <= 1) Then Return False
        For i As Integer = 0 To fids.Length - 1
            If fids(i) <> fid Then
                Dim xs As Double = GetBoardXs(BFno, fids(i))
                If Math.Abs(xs - 1) > 0.001 Then
                    Continue For
                End If
                Dim unionBlockobj As GraphicsBlock = CadObj.GetObjValue(BFno, fids(i))
                If unionBlockobj Is Nothing Then Continue For
                Dim upHeight As Integer
                Dim downHeight As Integer
                GetBoardUDheight(BFno, fids(i), Me.floornum, upHeight, downHeight)
                ' A board whose elevation span does not overlap is ignored, even if it coincides
                ' in plan.
                If Not IsCross(upHeight1, downHeight1, upHeight, downHeight, 0) Then
                    Continue For
                End If

                Dim overlaybllocks() As UnionBlock = Nothing
                OverlayClass.GetOverGraphy(CadObj, objBlock, unionBlockobj, overlaybllocks)   '叠加两个实例

                If overlaybllocks Is Nothing Then
                    Continue For
                End If

                Dim overArea As Double = 0
                Dim j As Integer
                For j = 0 To overlaybllocks.Length - 1
                    overArea += overlaybllocks(j).CalcArea
                Next
                ' The overlap must exceed a third of this board's area. With an area of 30, an
                ' overlap of 12 (0.4) reports the board, but an overlap of 10 does not.
                If overArea / mainArea > 1 / 3 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns 1/cos of the inclination angle, in degrees, from the board's layout parameters,
    ''' which are found through record.status. A board without parameters gives 1; an angle of 30
    ''' gives about 1.155.
    ''' </summary>
    Public Function GetBoardXs(fno As Integer, fid As Integer) As Double
        Dim record As New GraphyRec
        CadObj.GetRecByfid(fno, fid, record)
        Dim lebgleft As Double = 0
        Dim lay_cpt_itemID As Integer = 0
        Dim lay_cpt_infoID As Integer = 0

        LayParamClass.Getlay_cpt_itemIds(record.status, Nothing, Nothing, lay_cpt_itemID, lay_cpt_infoID)

        Dim downheightY_ As Double = 0
        Dim downHeight As Double = 0
        Dim upheightY_ As Double = 0
        Dim upHeight As Double = 0

        Dim area As Double = 0
        If LayParamClass.GetLay_cpt_tipboard_param(lay_cpt_itemID, downheightY_, downHeight, upheightY_, upHeight, lebgleft, area) = False Then
            Return 1
        End If

        Return 1 / Math.Cos(lebgleft / 180 * Math.PI)

    End Function
    '得到板实例构造的上下标高
    Public Sub GetBoardUDheight(fno As Integer, fid As Integer, floornum As Integer, ByRef upheight As Integer, ByRef downHeight As Integer)
        ' The bottom is this elevation minus the thickness: 3000 with a thickness of 120 gives
        ' 3000..2880.
        upheight = GetUpHeight(fno, fid, floornum)    '得到定标高
        Dim ply As Integer
        Dim record As New GraphyRec
        CadObj.GetRecByfid(fno, fid, record)
        ply = GetPly(record.type)
        downHeight = upheight - ply
    End Sub

    ''' <summary>
    ''' Returns the mean of the top and bottom elevations, or 0 if the read fails. When
    ''' upDownHeightID is 1, both values come from the instance's 楼层 顶标高(mm) property. 取层高 becomes
    ''' the floor height, and an empty bottom copies the top.
    ''' </summary>
    Private Function GetUpHeight(fno As Integer, fid As Integer, floornum As Integer) As Integer
        '取楼层实例底标高---------------------------------------------------------------------------
        '取底标高
        Dim upDownHeightID As Integer = 0
        Dim upheight As String = ""
        Dim downheight As String = ""
        Dim upHeightRef As String = Nothing
        If UpDownHeightClass.GetPorperParam(CadObj, fno, fid, upDownHeightID, upheight, downheight, upHeightRef) = False Then
            Return 0
        End If
        If upDownHeightID = 1 Then
            Dim record As New GraphyRec
            CadObj.GetRecByfid(fno, fid, record)
            upheight = DBOperationClass.GetInsProperPapram(record.type, "楼层 顶标高(mm)")
            downheight = upheight
        End If

        If upheight = "取层高" Then
            upheight = PaperClass.GetFloorHeight(floornum)
        End If

        If downheight = "取层高" Then
            downheight = PaperClass.GetFloorHeight(floornum)
        End If

        If downheight = "" Then downheight = upheight

        ' The Double mean is rounded half to even, so 3000 and 3001 give 3000.
        Return (CInt(upheight) + CInt(downheight)) / 2
    End Function
    ''' <summary>
    ''' The thickness is the first graphic parameter. If there are none, a message is shown and the
    ''' result is 0.
    ''' </summary>
    Public Shared Function GetPly(boardtype As Integer) As Integer
        Dim size() As Integer = Nothing

        DBOperationClass.GetMapInfoSize(boardtype, size)
        If size Is Nothing Then
            MsgBox("取板厚有问题")
            Return 0
        End If

        Return size(0)
    End Function
    '判断上下标高是否有交集，CrossHeight有交集长度
    Public Function IsCross(upheight1 As Integer, downHeight1 As Integer, upheight2 As Integer, downHeight2 As Integer, ByRef CrossHeight As Integer) As Boolean
        ' Returns true when two spans share height, using strict comparisons except that equal
        ' tops always count. CrossHeight receives the shared length. For example, 3000..2880
        ' against 2950..2830 gives 70, while 3000..2880 against 2880..2760 only touch and give
        ' False.
        CrossHeight = 0
        If upheight1 > upheight2 Then
            If upheight2 > downHeight1 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight2 - downHeight1
                Else
                    CrossHeight = upheight2 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        End If
        If upheight1 < upheight2 Then
            If upheight1 > downHeight2 Then
                If downHeight1 > downHeight2 Then
                    CrossHeight = upheight1 - downHeight1
                Else
                    CrossHeight = upheight1 - downHeight2
                End If
                Return True
            Else
                Return False
            End If
        End If
        '==
        If downHeight1 >= downHeight2 Then
            ' With equal tops, the shared length is the shorter span.
            CrossHeight = upheight1 - downHeight1
        Else
            CrossHeight = upheight2 - downHeight2
        End If
        Return True
    End Function

End Class
